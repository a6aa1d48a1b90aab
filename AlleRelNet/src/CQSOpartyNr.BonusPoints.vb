' Computes the bonus score for the running contest by branching on the API's subtype string. Each
' branch counts logged contacts through DBSupport and multiplies the count by a fixed weight for
' that branch. Most branches first fill AlleRelCommon.BonusStationCallsign with a default
' comma-separated list when it is empty, then pass that list to DBSupport.NumBonusQs and store the
' count in AlleRelCommon.BonusStationQsos. Several branches instead, or as well, award points per
' county from DBSupport.NumBonusCounties, gated on api.IsRoverMode and, in one branch, on the
' station category. The total is written to AlleRelCommon.BonusStationPoints as well as returned,
' so those shared fields reflect the last call.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Partial Friend Class CQSOpartyNr
    Inherits IContest

    ''' <summary>
    ''' Returns the bonus for the current subtype. Any subtype not listed below, and any gated
    ''' branch whose condition fails, leaves returnVal at zero, and that zero is still written back
    ''' to BonusStationPoints.
    ''' </summary>
    Private Function BonusPoints() As Long
        Dim returnVal As Long = 0
        Select Case api.SubType()

            Case "AC"
                ' The default list is applied only when the shared callsign is empty, so a value
                ' already set, including one left by an earlier subtype, is kept and counted
                ' instead. The sum below makes ten NumBonusQs calls, pairing the second-argument
                ' values 1 and 2 with each of five fourth-argument values.
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "VE1RAC, VE9RAC, VY2RAC, VO2RAC, VO1RAC, VE0CNM, VE0MMA, VO1ACQ, VE9ACQ, VA1ACQ"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 3501, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 3501, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 7001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 7001, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 14001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 14001, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 21001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 21001, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 28001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 28001, 1, True)

                ' Each counted contact is worth 5 points, so for example 4 counted contacts give
                ' 20.
                returnVal = AlleRelCommon.BonusStationQsos * 5
            Case "AR"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "WR5P"
                ' A single call with zero in every numeric argument and False as the flag. Each
                ' counted contact is worth 200, so 3 contacts give 600.
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 0, 0, 0, False)
                returnVal = AlleRelCommon.BonusStationQsos * 200

            Case "AZ"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "K7A"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 1, 0, 0, True)
                returnVal = AlleRelCommon.BonusStationQsos * 100

            Case "BC"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "VA7ODX, VA7ODX/M"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 0, 0, 0, True)
                returnVal = AlleRelCommon.BonusStationQsos * 20

            Case "CO"
                ' Non-rover entries qualify only with the PORTABLE station category, and any other
                ' category exits with zero. Rover mode skips the category check entirely.
                If api.IsRoverMode() = False Then
                    If AlleRelCommon.Station.CurrentContestInstance.StationCategory <> "PORTABLE" Then Exit Select
                End If
                ' Each county counted by NumBonusCounties(15) is worth 500, so 3 counties give
                ' 1500.
                returnVal = DBSupport.NumBonusCounties(15) * 500

            Case "CT"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "W1IG, W1IG/M"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 1, 0, 0, True)
                returnVal = AlleRelCommon.BonusStationQsos * 100

            Case "KS"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "KS0KS, KS0KS/M"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 1, 0, 1, True)
                returnVal = AlleRelCommon.BonusStationQsos * 100

            Case "KY"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "K4KCG"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 0, 0, 0, False)
                returnVal = AlleRelCommon.BonusStationQsos * 100

            Case "LA"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "N5LCC, N5LCC/M"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 1, 0, 0, True)
                returnVal = AlleRelCommon.BonusStationQsos * 100

            Case "MCC"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "VE9MCC, VA1MCC,  VY2MCC"
                ' Sixteen calls pair the second-argument values 1 and 2 with each of eight
                ' fourth-argument values, and each counted contact is worth 100.
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 1801, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 1801, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 3501, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 3501, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 7001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 7001, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 14001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 14001, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 21001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 21001, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 28001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 28001, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 50001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 50001, 1, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 0, 144001, 1, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 0, 144001, 1, True)
                returnVal = AlleRelCommon.BonusStationQsos * 100

            Case "MD"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "W3VPR"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 0, 0, 1, True)
                returnVal = AlleRelCommon.BonusStationQsos * 50

            Case "MO"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "W0MA, K0GQ"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 2, 0, 1, True)
                returnVal = AlleRelCommon.BonusStationQsos * 100

            Case "NC"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "W4DW, NI4BK, W1VOA"
                ' temp7 counts the shared callsign list, while temp7b counts a fixed list through
                ' NumBonusQsExch. The two counts are summed before the 50-point weight is applied.
                Dim temp7 As Integer = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 0, 0, 1, True)
                'Add 50 points for any special club that calls you
                Dim temp7b As Integer = DBSupport.NumBonusQsExch("SWA, WAR", 0, 0, 0, 1, False, #1/1/1900#)
                AlleRelCommon.BonusStationQsos = temp7 + temp7b
                returnVal = AlleRelCommon.BonusStationQsos * 50
                ' The extra 200 applies only when the combined count is exactly 5: 5 contacts give
                ' 250 + 200 = 450, while 6 give just 300.
                If AlleRelCommon.BonusStationQsos = 5 Then returnVal = 200 + returnVal

            Case "NM"
                ' Outside rover mode, this branch and the ON, TX and WI branches all return zero.
                If api.IsRoverMode() = False Then Exit Select
                returnVal = DBSupport.NumBonusCounties(15) * 5000

            Case "ON"
                If api.IsRoverMode() = False Then Exit Select
                ' returnVal is still zero at this point, so the addition works the same as a plain
                ' assignment; for example, 4 counties give 1200.
                returnVal = returnVal + DBSupport.NumBonusCounties(3) * 300

            Case "PA"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "K3ZMC"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 0, 0, 0, False)
                returnVal = AlleRelCommon.BonusStationQsos * 200
                ' The station bonus is kept for every entry, and only rover mode adds 500 per
                ' county. For example, 2 contacts and 3 counties give 400 + 1500 = 1900.
                If api.IsRoverMode() = False Then Exit Select
                returnVal = returnVal + DBSupport.NumBonusCounties(10) * 500

            Case "QC"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "VE2CRO,VA2RAC"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 0, 0, 0, False)
                returnVal = AlleRelCommon.BonusStationQsos * 10
                ' Every entry gets 10 per contact, and only rover mode adds 300 per county from
                ' NumBonusCounties(3).
                If api.IsRoverMode() = False Then Exit Select
                returnVal = returnVal + DBSupport.NumBonusCounties(3) * 300

            Case "SC"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "K4YTZ, W4CAE, WW4SF"
                ' Each callsign is counted separately with its own weight rather than through the
                ' shared list. BonusStationQsos is not assigned in this branch, so it keeps
                ' whatever value it held before. For example, one contact with each station gives
                ' 250 + 250 + 350 = 850.
                Dim temp25 As Integer = DBSupport.NumBonusQs("WW4SF", 0, 0, 0, 0, False) * 250
                Dim temp26 As Integer = DBSupport.NumBonusQs("K4YTZ", 0, 0, 0, 0, False)
                temp26 = temp26 * 250
                Dim temp27 As Integer = DBSupport.NumBonusQs("W4CAE", 0, 0, 0, 0, False)
                temp27 = temp27 * 350
                returnVal = temp25 + temp26 + temp27

            Case "SD"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "W0OJY"
                ' Same arguments as the AZ branch except that the flag is False.
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 1, 0, 0, False)
                returnVal = AlleRelCommon.BonusStationQsos * 100

            Case "TN"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "K4TCG, K4TCG/M"
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 0, 0, 0, True)
                returnVal = AlleRelCommon.BonusStationQsos * 100
                ' As in the PA branch, the 100-per-contact station bonus stands for every entry,
                ' and the 500-per-county bonus is added only in rover mode.
                If api.IsRoverMode() = False Then Exit Select
                returnVal = returnVal + DBSupport.NumBonusCounties(10) * 500

            Case "TX"
                If api.IsRoverMode() = False Then Exit Select
                ' Each county from NumBonusCounties(5) is worth 1000, so 2 counties give 2000.
                returnVal = DBSupport.NumBonusCounties(5) * 1000

            Case "VA"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "W4MYA, W4VA, K4LRG, N4FRS, W4OVH, W4NPS, W4RKC, K4XY"
                ' Two weighted counts are combined: 20 per contact from the shared list, then 50
                ' per contact from a second fixed list.
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 0, 0, 0, 1, False)
                returnVal = AlleRelCommon.BonusStationQsos * 20
                ' BonusStationQsos is overwritten here, so afterwards it holds only the second
                ' count. For example, 3 and 2 contacts give 60 + 100 = 160, with BonusStationQsos
                ' left at 2.
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs("K4L, K4O, K4V, K4E, K4R, K4S", 0, 0, 0, 1, False)
                returnVal = returnVal + AlleRelCommon.BonusStationQsos * 50

            Case "WA"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "W7DX, W7DX/M"
                ' Three calls with the second-argument values 1, 2 and 5 are summed, and each
                ' counted contact is worth 500.
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 1, 0, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 1, 0, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 5, 1, 0, 0, True)
                returnVal = AlleRelCommon.BonusStationQsos * 500

            Case "WI"
                If api.IsRoverMode() = False Then Exit Select
                returnVal = DBSupport.NumBonusCounties(12) * 500

            Case "WV"
                If Len(AlleRelCommon.BonusStationCallsign) = 0 Then AlleRelCommon.BonusStationCallsign = "W8WVA, W8WVA/M"
                ' Fifteen calls pair the second-argument values 1, 2 and 5 with each of five
                ' fourth-argument values, and each counted contact is worth 100.
                AlleRelCommon.BonusStationQsos = DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 1, 3501, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 1, 3501, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 5, 1, 3501, 0, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 1, 7001, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 1, 7001, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 5, 1, 7001, 0, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 1, 14001, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 1, 14001, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 5, 1, 14001, 0, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 1, 21001, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 1, 21001, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 5, 1, 21001, 0, True) +
                                                    DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 1, 1, 28001, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 2, 1, 28001, 0, True) + DBSupport.NumBonusQs(AlleRelCommon.BonusStationCallsign, 5, 1, 28001, 0, True)
                returnVal = AlleRelCommon.BonusStationQsos * 100

        End Select

        ' The result is written back on every call, including zero for unlisted subtypes, so the
        ' shared field matches the value returned.
        AlleRelCommon.BonusStationPoints = returnVal
        Return returnVal

    End Function
End Class
End Namespace
