' Sets up a QSO party contest variant that uses serial numbers: it checks each contact's exchange,
' lays out the log columns and entry window fields, and builds the entry window header text. Most
' choices branch on api.SubType and on the IsRST, IsNR and IsName tests. LogInfo, FrameText and
' EntryWindowInfo apply those tests in the same order, so the columns and header labels line up.
' Bonus-station setup is also triggered from LogInfo.
Imports AlleRel.KeyProcessor


Namespace AlleRel.Net
Partial Friend Class CQSOpartyNr
    Inherits IContest
    ''' <summary>
    ''' Returns an empty string when the contact passes. Checks stop at the first failure, so a bad
    ''' exchange is reported before a missing serial number. For MCC, the exchanges NB, NS and PE
    ''' are rejected.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If c.Sect = "ERR" Or Len(c.Exchange1) = 0 Then QsoErrorString = "Missing/Invalid Exchange" : Exit Function
        Select Case api.SubType
            Case "MCC"
                If c.Exchange1 = "NB" Or c.Exchange1 = "NS" Or c.Exchange1 = "PE" Then QsoErrorString = "Missing/Invalid Exchange" : Exit Function
        End Select

        ' A serial number of zero counts as missing only when the contest uses numbers.
        If IsNR() And c.NR = 0 Then QsoErrorString = "Missing/Invalid Serial Number" : Exit Function
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""

    End Function

    ''' <summary>
    ''' Appends log columns in display order, each with its width. Optional columns are added only
    ''' when the matching contest test or mode setting applies.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_renamed As Object)
        Dim z As String
        Dim u As String
        Dim x As LogItems
        x = CObj_renamed
        x.Add(LogItem.LogItemNameType.Timestamp, 1000)
        x.Add(LogItem.LogItemNameType.CallSign, 1000)
        x.Add(LogItem.LogItemNameType.Frequency, 900)
        If api.IsRoverMode = True Then
            x.Add(LogItem.LogItemNameType.RoverLocation, 1200)
        End If
        If IsRST() Then
            x.Add(LogItem.LogItemNameType.SentReport, 500)
            x.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        End If
        If AlleRelCommon.IsModeCatgryMixedOrDigital Then
            x.Add(LogItem.LogItemNameType.Mode, 500)
        End If
        If IsNR() Then
            x.Add(LogItem.LogItemNameType.SentNR, 600)
            x.Add(LogItem.LogItemNameType.NR, 600)
        End If
        If IsName() Then
            u = api.SubType
            x.Add(LogItem.LogItemNameType.opname, 1100)
        End If
        ' MARAC gets a wider exchange column, 1000 against 600 for the other subtypes.
        Select Case api.SubType
            Case "MARAC"
                x.Add(LogItem.LogItemNameType.Exchange1, 1000)
            Case Else
                x.Add(LogItem.LogItemNameType.Exchange1, 600)
        End Select
        If MyStateContest(Nothing) Then
            z = api.SubType
            x.Add(LogItem.LogItemNameType.Section, 600)
        End If
        x.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        ' A second multiplier column is added only when the contest has more than one multiplier.
        If Nummults() > 1 Then
            x.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        End If
        x.Add(LogItem.LogItemNameType.Points, 500)
        Select Case api.SubType
            Case "DE", "7QP", "IN", "NEWE"
                x.Add(LogItem.LogItemNameType.MiscText, 800)
        End Select

        ' The listed subtypes get no country prefix column and all others do. For example, "DE"
        ' falls to Case Else and gets a 500-wide column.
        Select Case api.SubType
            Case "AC", "BC", "CA", "CP", "GA", "HI", "IA", "IN", "IN7QPNE",
                    "KS", "MARAC", "MI", "MN", "MO", "MT", "NJ", "NY", "OH", "OK",
                    "ON", "PA", "QC", "SC", "WI"
            Case Else
                x.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        End Select

        ' Bonus setup runs only while QsoPartyDoneOnce is false. The bonus call list is loaded
        ' only when the bonus callsign string is non-empty.
        If Not AlleRelCommon.QsoPartyDoneOnce Then
            BonusPoints()
            If Len(AlleRelCommon.BonusStationCallsign) > 0 Then CurrentBonusStationCalls()
        End If

    End Sub
    ''' <summary>
    ''' BonusStationCallsign is split on commas and each entry is trimmed before comparison, so a
    ''' list "X, Y" matches a contact whose base call is Y.
    ''' </summary>
    Friend Overrides Function IsBonusStation(ByRef c As Object) As Boolean
        Dim CallsignArray As String()
        CallsignArray = AlleRelCommon.BonusStationCallsign.Split(","c)
        For Each sCall As String In CallsignArray
            If AlleRelCommon.BaseCall(c.callsign) = sCall.Trim Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Accepts the exchange if it appears in the state/province list or in the QSOPARTY lookup
    ''' filtered by contest subtype. A non-empty result counts as a match.
    ''' </summary>
    Friend Overrides Function IsValidExchange(ByRef ExchStr As String) As Boolean
        If DBSupport.ValidateInLookup(StateProvinceListName(), ExchStr, "", False).Length > 0 OrElse
            DBSupport.ValidateInLookup("QSOPARTY", ExchStr, api.ContestSubType, False).Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' With RST and NR both on and no name, the header is "Snt    Rcv     SentNR  RcvNR     Exch".
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = ""

        If IsRST() Then FrameText = "Snt    Rcv"
        If IsRST() And IsNR() Then FrameText = FrameText & "     "
        If IsNR() Then FrameText = FrameText & "SentNR  RcvNR"
        If IsName() Then
            Dim t = api.SubType
            FrameText = FrameText & "  Name      "

        End If
        FrameText = FrameText & "     Exch"
    End Function
    ''' <summary>
    ''' Fields are added in the same order as the FrameText labels. MARAC again gets the wider
    ''' exchange box, 1400 against 1200.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_renamed As Object)
        Dim x As LogItems
        x = CObj_renamed
        If IsRST() Then
            x.Add(LogItem.LogItemNameType.SNTText, 450)
            x.Add(LogItem.LogItemNameType.RCVText, 450)
        End If
        If IsNR() Then
            x.Add(LogItem.LogItemNameType.SntNrText, 600)
            x.Add(LogItem.LogItemNameType.RcvNrText, 600)

        End If
        If IsName() Then
            Dim t = api.SubType
            x.Add(LogItem.LogItemNameType.NameText, 1100)
        End If

        Select Case api.SubType
            Case "MARAC"
                x.Add(LogItem.LogItemNameType.Exchange1Text, 1400)
            Case Else
                x.Add(LogItem.LogItemNameType.Exchange1Text, 1200)
        End Select

    End Sub

End Class
End Namespace
