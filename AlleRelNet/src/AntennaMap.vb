' Keeps an in-memory table of antennas, loaded from the Antennas_New table, and answers which
' antenna to use for a frequency and a bearing. init fills per-code arrays (name, sector text,
' port, offset, bidirectional flag and parsed sector degrees). For each band it also builds a row
' of antenna codes in ascending code order, padded with -1. NextAntennaForBand cycles through a
' band's row, while AntennaForBandAndDir picks the first antenna whose sector covers a bearing;
' both record their pick in LastAntennaOnBand, which a later call with antenna -1 returns
' directly. init must run before any lookup, and every code must lie in 0..64 to index the arrays.
Namespace AlleRel.Net
    Friend Class AntennaMap
        Const NumBands As Int16 = 28
        ''' <summary>
        ''' The row is the band index from BandIndexFor and the column is a slot; slots hold antenna
        ''' codes filled left to right, and -1 marks the end of the list.
        ''' </summary>
        Dim Antennas(NumBands, 64) As Int16
        ''' <summary>
        ''' Start and end of each antenna's sector in degrees, indexed by code; both being 0 means
        ''' the antenna has no usable sector.
        ''' </summary>
        Dim SectorDeg1(64) As Int16
        Dim SectorDeg2(64) As Int16
        ''' <summary>
        ''' Per band, the code last returned by the selection methods, or -1 when none has been
        ''' chosen yet.
        ''' </summary>
        Dim LastAntennaOnBand(NumBands) As Object
        Dim AntennaNames(64) As String
        Dim AntennaSectors(64) As String
        Dim Ports(64) As String
        Dim offset(64) As Double
        Dim Bidirectional(64) As Boolean

        Sub New()
        End Sub

        Sub init()

            Dim rdr As SQLite.SQLiteDataReader = Nothing
            Dim sql As String
            Dim Antstring As String
            Dim i As Int16
            Dim j As Int16
            Dim ThisBandIndex As Int16 = BandIndexFor(0)
            Dim abands() As String
            Dim z As Int16

            Try

                ' Every slot and remembered choice starts at -1, so the searches for -1 below find
                ' the first free slot.
                For i = 0 To NumBands
                    For j = 0 To 64
                        Antennas(i, j) = -1
                    Next
                    LastAntennaOnBand(i) = -1
                Next

                ' Ordering by code makes each band row list antennas in ascending code order,
                ' which is the cycle order used by NextAntennaForBand.
                sql = ("Select * from Antennas_New order by code")
                rdr = AdminDb.ExecuteQuery(sql)
                While rdr.Read
                    Antstring = NullsOk(rdr("bands"))
                    ' The bands field may be separated by commas or spaces; commas become spaces
                    ' and doubled spaces are collapsed before splitting, so "40, 20" becomes "40
                    ' 20".
                    If InStr(Antstring, ",") Then
                        Antstring = ReplaceAll(Antstring, ",", " ")
                    End If
                    Antstring = ReplaceAll(Antstring, "  ", " ")
                    ' A code outside 0..64 throws here; the catch below reports it, and no further
                    ' rows are loaded.
                    AntennaNames(CInt(rdr("code"))) = NullsOk(rdr("Antenna"))
                    AntennaSectors(CInt(rdr("code"))) = NullsOk(rdr("Sector"))
                    If AntennaSectors(CInt(rdr("code"))) <> "" Then
                        ' The sector text is passed ByRef, so when it contains a dash the stored
                        ' text comes back with its spaces removed.
                        GetSectorDegsIfValid(AntennaSectors(CInt(rdr("code"))), CShort(rdr("code")))
                    End If
                    Ports(CInt(rdr("code"))) = NullsOk(rdr("Ports"))
                    offset(CInt(rdr("code"))) = Val(NullsOk(rdr("offset")))
                    Bidirectional(CInt(rdr("code"))) = CBool(NullsOk(rdr("Bidirectional")))
                    abands = Split(Antstring, " ")
                    For z = 0 To UBound(abands)
                        ' A token that can't be read as a number falls back to the row for
                        ' frequency 0.
                        ThisBandIndex = BandIndexFor(0)
                        If IsNumeric(abands(z)) Then
                            ' A token such as "20" is scaled to 20000 before lookup, while 10, 18
                            ' and 24 are looked up by 10101, 18068 and 24890 instead of 10000,
                            ' 18000 and 24000.
                            ThisBandIndex = BandIndexFor(Val(abands(z)) * 1000)
                            If Val(abands(z)) = 10 Then ThisBandIndex = BandIndexFor(10101)
                            If Val(abands(z)) = 18 Then ThisBandIndex = BandIndexFor(18068)
                            If Val(abands(z)) = 24 Then ThisBandIndex = BandIndexFor(24890)
                        Else
                            ' This retries with dots turned into commas, so a value like "1.8"
                            ' still parses where the current culture uses a decimal comma, giving
                            ' 1800.
                            abands(z) = ReplaceAll(abands(z), ".", ",")
                            If IsNumeric(abands(z)) Then
                                ThisBandIndex = BandIndexFor(CDbl(abands(z)) * 1000)
                                If CDbl(abands(z)) = 10 Then ThisBandIndex = BandIndexFor(10101)
                                If CDbl(abands(z)) = 18 Then ThisBandIndex = BandIndexFor(18068)
                                If CDbl(abands(z)) = 24 Then ThisBandIndex = BandIndexFor(24890)
                            End If
                        End If

                        ' This only checks that the raw field is non-empty; the antenna is
                        ' appended once per token, into the first free slot of that token's band
                        ' row.
                        Antstring = NullsOk(rdr("bands"))
                        If Not String.IsNullOrEmpty(Antstring) Then
                            For j = 0 To 64
                                If Antennas(ThisBandIndex, j) = -1 Then
                                    Antennas(ThisBandIndex, j) = CShort(rdr("code"))
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End While

            Catch ex As Exception
                HandleError(ex, "", "", "")
            Finally
                CloseSQLiteDataReader(rdr)
            End Try

        End Sub
        ''' <summary>
        ''' Returns the antenna after AntennaNumber in the band's row, wrapping to slot 0 after the
        ''' last filled slot: with row [3, 7, -1, ...], 3 gives 7 and 7 gives 3. With -1, the
        ''' remembered antenna for the band is returned if there is one; otherwise -1 matches the
        ''' first empty slot and so yields slot 0. A code not in the row also yields slot 0, and a
        ''' band index of 0 returns 0 and records nothing.
        ''' </summary>
        Function NextAntennaForBand(ByRef AntennaNumber As Int16, ByRef Freq As Double) As Int16
            Dim Temp As Int16 = 0
            Dim j As Int16
            Dim BandIndex As Int16 = BandIndexFor(Freq)

            If BandIndex <> 0 Then
                If LastAntennaOnBand(BandIndex) <> -1 AndAlso AntennaNumber = -1 Then
                    Temp = LastAntennaOnBand(BandIndex)
                Else
                    Temp = Antennas(BandIndex, 0)
                    For j = 0 To 64
                        If Antennas(BandIndex, j) = AntennaNumber Then
                            If j = 64 OrElse Antennas(BandIndex, j + 1) = -1 Then
                                Temp = Antennas(BandIndex, 0)
                            Else
                                Temp = Antennas(BandIndex, j + 1)
                            End If
                            LastAntennaOnBand(BandIndex) = Temp
                            Return Temp
                        End If
                    Next
                    LastAntennaOnBand(BandIndex) = Temp
                End If
            End If
            Return Temp
        End Function

        ''' <summary>
        ''' Returns the first antenna in the band's row that has sector text and whose sector
        ''' contains Direction, skipping empty slots; if none matches, slot 0 is returned and
        ''' remembered. AntennaNumber is only used for the -1 shortcut to the remembered antenna,
        ''' and a band index of 0 returns 0.
        ''' </summary>
        Function AntennaForBandAndDir(ByRef AntennaNumber As Int16, ByRef Freq As Double, ByRef Direction As Int16) As Int16
            Dim Temp As Int16 = 0
            Dim j As Int16
            Dim BandIndex As Int16 = BandIndexFor(Freq)

            If BandIndex <> 0 Then
                If LastAntennaOnBand(BandIndex) <> -1 AndAlso AntennaNumber = -1 Then
                    Temp = LastAntennaOnBand(BandIndex)
                Else
                    Temp = Antennas(BandIndex, 0)
                    For j = 0 To 64
                        If Antennas(BandIndex, j) = -1 Then Continue For 'We need something with a sector
                        If AntennaSectors(Antennas(BandIndex, j)) = "" Then Continue For
                        If j = 64 Then
                            Temp = Antennas(BandIndex, 0)
                        Else
                            If BearingWithinSector(Direction, Antennas(BandIndex, j)) Then
                                Temp = Antennas(BandIndex, j)
                                LastAntennaOnBand(BandIndex) = Temp
                                Return Temp
                            End If

                        End If
                    Next
                    LastAntennaOnBand(BandIndex) = Temp
                End If
            End If
            Return Temp
        End Function

        ''' <summary>
        ''' Codes that were never loaded also get the default text, since their array entry is
        ''' Nothing.
        ''' </summary>
        Function AntennaNameFor(ByRef AntennaNumber As Int16) As String
            Dim Temp As String
            Dim Temp2 As String
            Temp = "No Antenna Defined"
            If AntennaNumber = -1 Then Return Temp
            Temp2 = AntennaNames(AntennaNumber)
            If Temp2 IsNot Nothing Then Temp = Temp2
            Return Temp
        End Function

        ''' <summary>
        ''' A negative code is returned as its own text, so -1 gives "-1".
        ''' </summary>
        Function SectorFor(ByRef anAntennaCode As Int16) As String
            If anAntennaCode < 0 Then Return anAntennaCode
            Return AntennaSectors(anAntennaCode)
        End Function

        Function PortFor(ByRef anAntennaCode As Int16) As String
            If anAntennaCode < 0 Then Return anAntennaCode
            Return Ports(anAntennaCode)
        End Function

        ''' <summary>
        ''' The offset is returned as text, and a negative code gives "0".
        ''' </summary>
        Function OffsetFor(ByRef anAntennaCode As Int16) As String
            If anAntennaCode < 0 Then Return 0
            Return offset(anAntennaCode)
        End Function

        Function BidirectionalFor(ByRef anAntennaCode As Int16) As Boolean
            If anAntennaCode < 0 Then Return False
            Return Bidirectional(anAntennaCode)
        End Function

        ''' <summary>
        ''' Parses text like "30-120" into start 30 and end 120 for AntNr. Both values are first
        ''' reset to 0, so text without exactly one dash, with non-numeric parts, or with values
        ''' outside 0..360 leaves the antenna with no sector. The values are stored as Int16, so
        ''' fractional degrees are rounded.
        ''' </summary>
        Public Sub GetSectorDegsIfValid(ByRef Sector As String, ByRef AntNr As Int16)

            Dim aa() As String

            SectorDeg1(AntNr) = 0
            SectorDeg2(AntNr) = 0
            If InStr(Sector, "-") Then
                Sector = ReplaceAll(Sector, " ", "")
                aa = Split(Sector, "-")
                If UBound(aa) <> 1 Then Return
                If Not IsNumeric(aa(0)) OrElse
                   Not IsNumeric(aa(1)) OrElse
                   (Val(aa(0)) > 360 Or Val(aa(0)) < 0) OrElse
                   (Val(aa(1)) > 360 Or Val(aa(1)) < 0) Then Return
                SectorDeg1(AntNr) = Val(aa(0))
                SectorDeg2(AntNr) = Val(aa(1))
            End If
        End Sub

        ''' <summary>
        ''' Tests the bearing against the sector running from start to end. With 30-120, a bearing
        ''' of 90 is inside; with 300-60 the range wraps through 0, so 10 or 350 is inside. Equal
        ''' non-zero endpoints match nothing.
        ''' </summary>
        Public Function BearingWithinSector(ByRef Bearing As Int16, ByRef AntNr As Int16) As Boolean

            BearingWithinSector = False

            If SectorDeg1(AntNr) = 0 And SectorDeg2(AntNr) = 0 Then Return False

            Select Case True

                Case SectorDeg2(AntNr) > SectorDeg1(AntNr)
                    BearingWithinSector = (Bearing >= SectorDeg1(AntNr) And
                                           Bearing <= SectorDeg2(AntNr))
                Case SectorDeg1(AntNr) > SectorDeg2(AntNr)
                    BearingWithinSector = (Bearing >= SectorDeg1(AntNr) Or
                                           Bearing <= SectorDeg2(AntNr))
            End Select

            'Allow for opposite direction as well
            If Not Bidirectional(AntNr) Then Return BearingWithinSector
            If BearingWithinSector Then Return BearingWithinSector
            ' For a bidirectional antenna the sector is turned by 180 degrees and tested again:
            ' 30-120 becomes 210-300, so a bearing of 250 matches. The shifted values are written
            ' into the shared arrays and then restored, so later calls see the original sector.
            Dim SavedDeg1 As Int16 = SectorDeg1(AntNr)
            Dim SavedDeg2 As Int16 = SectorDeg2(AntNr)
            SectorDeg1(AntNr) += 180
            If SectorDeg1(AntNr) > 360 Then SectorDeg1(AntNr) -= 360
            SectorDeg2(AntNr) += 180
            If SectorDeg2(AntNr) > 360 Then SectorDeg2(AntNr) -= 360

            Select Case True
                Case SectorDeg2(AntNr) > SectorDeg1(AntNr)
                    BearingWithinSector = (Bearing >= SectorDeg1(AntNr) And
                                           Bearing <= SectorDeg2(AntNr))
                Case SectorDeg1(AntNr) > SectorDeg2(AntNr)
                    BearingWithinSector = (Bearing >= SectorDeg1(AntNr) Or
                                           Bearing <= SectorDeg2(AntNr))

            End Select
            SectorDeg1(AntNr) = SavedDeg1
            SectorDeg2(AntNr) = SavedDeg2
        End Function

    End Class
End Namespace
