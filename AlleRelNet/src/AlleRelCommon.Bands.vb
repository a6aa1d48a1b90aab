Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' One amateur band: its row in the band tables, its name in MHz as the log stores it (the Band
    ''' column), and its edges in kHz (the lowest CW and highest SSB edge that LoadBands sets by
    ''' default).
    ''' </summary>
    Private Structure BandEdges
        Public ReadOnly Index As Integer
        Public ReadOnly Label As Single
        Public ReadOnly Low As Double
        Public ReadOnly High As Double
        Public ReadOnly Meters As Integer

        Public Sub New(index As Integer, label As Single, low As Double, high As Double, meters As Integer)
            Me.Index = index
            Me.Label = label
            Me.Low = low
            Me.High = high
            Me.Meters = meters
        End Sub
    End Structure

    ''' <summary>
    ''' The rows 1 to 28 of CWBands, SSBBands and DigiBands, lowest band first. Bands above 2 m have
    ''' no whole-metre name (MMeterBandFor names the millimetre bands).
    ''' </summary>
    Private ReadOnly BandTable As BandEdges() = {
        New BandEdges(1, 1.8!, 1800, 2000, 160),
        New BandEdges(2, 3.5!, 3500, 4000, 80),
        New BandEdges(3, 5, 5000, 5999, 60),
        New BandEdges(4, 7, 7000, 7300, 40),
        New BandEdges(5, 10, 10100, 10150, 30),
        New BandEdges(6, 14, 14000, 14350, 20),
        New BandEdges(7, 18, 18068, 18168, 17),
        New BandEdges(8, 21, 21000, 21450, 15),
        New BandEdges(9, 24, 24890, 24990, 12),
        New BandEdges(10, 28, 28000, 29700, 10),
        New BandEdges(11, 50, 50000, 54000, 6),
        New BandEdges(12, 70, 70000, 70500, 4),
        New BandEdges(13, 144, 144000, 148000, 2),
        New BandEdges(14, 222, 222000, 225000, 0),
        New BandEdges(15, 420, 420000, 451000, 0),
        New BandEdges(16, 902, 902000, 928000, 0),
        New BandEdges(17, 1240, 1240000, 1300000, 0),
        New BandEdges(18, 2300, 2300000, 2450000, 0),
        New BandEdges(19, 3300, 3300000, 3500000, 0),
        New BandEdges(20, 5650, 5650000, 5925000, 0),
        New BandEdges(21, 10000, 10000000, 10500000, 0),
        New BandEdges(22, 24000, 24000000, 24250000, 0),
        New BandEdges(23, 47000, 47000000, 47200000, 0),
        New BandEdges(24, 76000, 75500000, 81000000, 0),
        New BandEdges(25, 122250, 122250000, 123000000, 0),
        New BandEdges(26, 134000, 134000000, 141000000, 0),
        New BandEdges(27, 241000, 241000000, 250000000, 0),
        New BandEdges(28, 400000000, 400000000000.0, 410000000000.0, 0)}

    ''' <summary>
    ''' The 2190 m band has a name (ADIF and Cabrillo) but no row in the band tables.
    ''' </summary>
    Private ReadOnly Band2190m As New BandEdges(0, 0.136!, 135.7, 137.8, 2190)

    Private Function BandRowFor(ByVal Frequency As Double) As Integer
        For i As Integer = 0 To BandTable.Length - 1
            If Frequency >= BandTable(i).Low AndAlso Frequency <= BandTable(i).High Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The row for a frequency inside a band, or for a band's name times 1000 (10000 for the
    ''' 10.1 MHz band, as callers write BandFor(f) * 1000).
    ''' </summary>
    Private Function BandRowForFrequencyOrName(ByVal Frequency As Double) As Integer
        Dim row As Integer = BandRowFor(Frequency)
        If row >= 0 Then Return row
        For i As Integer = 0 To BandTable.Length - 1
            If Math.Abs(BandTable(i).Label * 1000.0 - Frequency) < 0.5 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The band of a frequency in kHz, named in MHz as the log's Band column holds it: 1.8, 3.5, 5,
    ''' 7, 10, 14 … 144, 222, 420, 902, 1240 … 400000000 (light); 0.136 for 2190 m; 0 outside the
    ''' bands. The edges are inclusive.
    ''' </summary>
    Public Function BandFor(ByVal Frequency As Double) As Single
        Dim row As Integer = BandRowFor(Frequency)
        If row >= 0 Then Return BandTable(row).Label
        If Frequency >= Band2190m.Low AndAlso Frequency <= Band2190m.High Then Return Band2190m.Label
        Return 0
    End Function

    ''' <summary>
    ''' The row of the band tables (1 to 28) for a frequency in kHz, 0 outside the bands. Round
    ''' names below a band's edge (10000, 18000, 24000) are outside.
    ''' </summary>
    Public Function BandIndexFor(ByVal Frequency As Double) As Integer
        Dim row As Integer = BandRowFor(Frequency)
        Return If(row < 0, 0, BandTable(row).Index)
    End Function

    ''' <summary>
    ''' The band's name in metres: 160, 80, 60, 40, 30, 20, 17, 15, 12, 10, 6, 4 or 2; 0 for other
    ''' frequencies.
    ''' </summary>
    Public Function MeterBandFor(ByVal Frequency As Double) As Integer
        Dim row As Integer = BandRowFor(Frequency)
        Return If(row < 0, 0, BandTable(row).Meters)
    End Function

    ''' <summary>
    ''' The fixed lower edge of the band (7040 gives 7000), whatever sub-bands are set; a frequency
    ''' outside the bands is returned as it is.
    ''' </summary>
    Public Function AbsBandBottom(ByVal Frequency As Double) As Double
        Dim row As Integer = BandRowFor(Frequency)
        Return If(row < 0, Frequency, BandTable(row).Low)
    End Function

    ''' <summary>
    ''' The lower edge of the band, or of the mode's part of it, from the edges LoadBands set: "CW"
    ''' modes the CW segment, phone modes the SSB segment, other modes the digital segment (the CW
    ''' segment where none is set), "" the whole band. The frequency may also be a band name times
    ''' 1000. 0 outside the bands.
    ''' </summary>
    Public Function BandBottom(ByVal Frequency As Double, Optional ByVal Mode As String = "") As Double
        Return BandEdge(Frequency, Mode, 0)
    End Function

    ''' <summary>
    ''' The upper edge, chosen as BandBottom chooses the lower one; 0 outside the bands.
    ''' </summary>
    Public Function BandTop(ByVal Frequency As Double, Optional ByVal Mode As String = "") As Double
        Return BandEdge(Frequency, Mode, 1)
    End Function

    ''' <summary>
    ''' side 0 is the lower edge, 1 the upper. Rows not yet loaded (0) fall back to the whole band.
    ''' </summary>
    Private Function BandEdge(ByVal Frequency As Double, ByVal Mode As String, ByVal side As Integer) As Double
        Dim row As Integer = BandRowForFrequencyOrName(Frequency)
        If row < 0 Then Return 0
        Dim band As BandEdges = BandTable(row)
        Dim i As Integer = band.Index
        If Mode Is Nothing Then Mode = ""
        Mode = Mode.Trim().ToUpperInvariant()
        Dim lo, hi As Double
        If Mode.Length = 0 Then
            lo = MinLoaded(CWBands(i, 0), SSBBands(i, 0), DigiBands(i, 0))
            hi = Math.Max(Math.Max(CWBands(i, 1), SSBBands(i, 1)), DigiBands(i, 1))
        ElseIf Mode.StartsWith("CW") Then
            lo = CWBands(i, 0) : hi = CWBands(i, 1)
        ElseIf IsPhoneMode(Mode) OrElse Mode = "PH" Then
            lo = SSBBands(i, 0) : hi = SSBBands(i, 1)
        ElseIf DigiBands(i, 0) <> 0 Then
            lo = DigiBands(i, 0) : hi = DigiBands(i, 1)
        Else
            lo = CWBands(i, 0) : hi = CWBands(i, 1)
        End If
        If lo = 0 OrElse hi = 0 Then
            lo = band.Low : hi = band.High
        End If
        Return If(side = 0, lo, hi)
    End Function

    Private Function MinLoaded(ParamArray values() As Double) As Double
        Dim loaded = values.Where(Function(v) v > 0)
        Return If(loaded.Any(), loaded.Min(), 0)
    End Function

End Module
End Namespace
