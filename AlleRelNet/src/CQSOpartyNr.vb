' Supplies the QSO party contest's settings to the host through IContest overrides. Initialize
' registers the contest with the api and resets party state. The other members answer host
' queries, and SelfSpotAllowed and Nummults decide by the party subtype the api reports.
' Initialize must run before those two, since they read api.
Namespace AlleRel.Net
Partial Friend Class CQSOpartyNr
    Inherits IContest

    Public Sub New()
        MyBase.New()

    End Sub

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed

        api.AddChgContest("QSOPARTY", "QSO Parties (US and Canada)", "QSO-PARTY", "Both", 3, "Exchange1", "N/A", "N/A", 2, 1, "3.0")
        UsesDigitalTimeRoutine = False

        ' Reset the party state so each Initialize starts from a clean value.
        QsoPartyDoneOnce = 0
        QSOPartyBonusString = ""
    End Sub

    Friend Overrides Function SentSerialNrEditAllowed() As Boolean
        SentSerialNrEditAllowed = False
    End Function

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Dim mf = api.SubType()
        SelfSpotAllowed = False

        Select Case mf
            ' Only these subtypes allow self-spotting; any other subtype, including an empty one,
            ' leaves the False set above.
            Case "AC", "AL", "AZ", "CO", "DE", "GA", "IL", "IN", "IN7QPNE", "KS", "KY", "MI", "MN", "MO", "NEWE", "NJ", "NM", "NV", "OH", "ON", "PA", "QC", "SC", "TN", "TX", "VA", "VT", "WA", "WI", "7QP"
                SelfSpotAllowed = True

        End Select

    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return CType(aStr, String)
    End Function

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            ' The window is named "Section" when IsSection holds; otherwise it takes the state or
            ' province list name.
            If IsSection() Then
                MultWindowType = "Section"
            Else
                MultWindowType = StateProvinceListName()
            End If
        End Get
    End Property

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        ' Defaults to one multiplier. Only in-state operation in a listed subtype raises it, so
        ' "IA" in-state gives 2 and out-of-state gives 1.
        Nummults = 1
        If MyStateContest(Nothing) Then
            Dim mf = api.SubType()

            Select Case mf
                Case "AC", "AL", "BC", "CO", "CP", "HI", "IA", "IL", "KY", "MAQP", "ME", "MO", "MT", "NM", "NY", "NV", "OK", "PA", "SC", "SD", "VT", "WI", "WV"
                    Nummults = 2
                Case "VA"
                    ' VA counts two only in rover mode. The repeated MyStateContest check is
                    ' already true inside this branch.
                    If MyStateContest(Nothing) AndAlso api.IsRoverMode() Then Nummults = 2
            End Select
        End If

    End Function


End Class
End Namespace
