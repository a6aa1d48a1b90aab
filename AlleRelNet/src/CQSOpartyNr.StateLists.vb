' Supplies contest-specific behaviour for a family of QSO parties: a blank per-QSO print line,
' band rules for QSO numbering and multipliers, and mainly the choice of the state/province list
' name for the selected contest subtype. StateProvinceListName branches on the subtype, and for
' the linked DE, IN, NEWE and 7QP parties it also asks MyStateContest whether to return an
' in-state or an out-of-state list. Across calls it shares the DisplayOnce flag, so guidance text
' reaches the operator at most once while that flag stays True.
Namespace AlleRel.Net
Partial Class CQSOpartyNr
    Inherits IContest

    ''' <summary>
    ''' Always returns an empty string, whatever the passed object holds.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Return ""

    End Function

    ''' <summary>
    ''' QSO numbers run per band only for the CA and PA subtypes, and then only when the current
    ''' contest instance is multi-multi; every other subtype numbers QSOs across all bands.
    ''' </summary>
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' This reads api.SubType(), while StateProvinceListName reads api.ContestSubType().
        Select Case api.SubType()
            Case "CA", "PA"
                Return Station.CurrentContestInstance.IsMultiMulti()
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Fixed column titles for the generic print layout, kept as one space-padded string.
    ''' </summary>
    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Freq  Md Date       Time MyCall        Exch       Call          Exch             Pt Comment"
    End Function

    ''' <summary>
    ''' Multipliers count on every band in kAllHFContestBands.
    ''' </summary>
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    ''' <summary>
    ''' Intentionally empty: a callsign change needs no extra handling here.
    ''' </summary>
    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    ''' <summary>
    ''' Maps the contest subtype to a list name; subtypes sharing a rule set share a case and so get
    ''' the same name.
    ''' </summary>
    Private Function StateProvinceListName() As String
        Dim Contest As String = api.ContestSubType()

        Select Case Contest
            Case "BC"
                Return "50S13RAC"
            Case "AC"
                Return "50S13P_AC"
            Case "CP"
                Return "50S13P_CP"
            Case "AL", "AR", "AZ", "CA", "CO", "CT", "IA", "KS", "MD", "MS", "MT", "NE", "NH", "NJ", "NM", "NY", "OK",
                 "SD", "TN", "TX", "VT", "WA", "WI", "WV"
                Return "50S13P"
            Case "FL", "GA", "HI", "IL", "KY", "MI", "MN", "NC", "ND", "SC", "VA"
                Return "50SDC13P"
            Case "DE"
                ' For DE, IN, NEWE and 7QP, MyStateContest picks the branch: True gives the
                ' party's in-state list plus a one-time note, False gives the shared out-of-state
                ' list.
                If MyStateContest(Nothing) Then
                    ' The note is shown only while DisplayOnce is False and a main entry window
                    ' exists; with no window the list name is still returned and the flag stays
                    ' False, so a later call can show it.
                    If DisplayOnce = False AndAlso MainEntryWindow IsNot Nothing Then
                        Dim s As String
                        s =
                            "Counties logged in the IN, NEWE, and 7QP QSO parties will be automatically mapped to the correct state." & vbCr & vbCr &
                            "Log the complete IN, NEWE, and 7QP county exchanges. Submit the same log to the other QSO parties."
                        ' Text goes to entry window 1. Example: in-state DE with DisplayOnce False
                        ' appends the note, sets the flag and returns "50SDEInSt"; a second call
                        ' returns the same name silently.
                        Station.EntryWindowFor(1).NIMBAppendTextInvoke(s,
                                                                       ForeColorFor(AppStyles.GridAlternateColor), True)
                        DisplayOnce = True
                    End If
                    Return "50SDEInSt"
                Else
                    Return "50S13P7QP"
                End If

            Case "IN"
                If MyStateContest(Nothing) Then
                    If DisplayOnce = False AndAlso MainEntryWindow IsNot Nothing Then
                        Dim s As String
                        s =
                            "Counties logged in the DE, NEWE, and 7QP QSO parties will be automatically mapped to the correct state." & vbCr & vbCr &
                            "Log the complete DE, NEWE, and 7QP county exchanges. Submit the same log to the other QSO parties."
                        Station.EntryWindowFor(1).NIMBAppendTextInvoke(s,
                                                                       ForeColorFor(AppStyles.GridAlternateColor), True)
                        DisplayOnce = True
                    End If
                    Return "50SINInSt"
                Else
                    Return "50S13P7QP"
                End If

            Case "MAQP"
                Return "50S13PCY0"
            Case "MARAC"
                Return "50S0P"
            Case "MO"
                Return "50S13MO"
            Case "ID", "MCC", "ME"
                Return "50S14P"
            ' Combined subtype for logging DE, IN, NEWE and 7QP together.
            Case "IN7QPNE"
                ' DisplayOnce is tested once here, so the error box and the logging note appear
                ' together on the first call only.
                If DisplayOnce = False AndAlso MainEntryWindow IsNot Nothing Then
                    ' In-state users get a critical message box, yet the code does not stop: the
                    ' note below is still appended and the same list name returned.
                    If MyStateContest(Nothing) Then
                        MsgBox(
                            "This contest is not designed for In-State users of the DE, IN, NEWE, or 7QP QSO Party." & vbCr & vbCr &
                            "Open the correct QSO party contest (DE, IN, NEWE, or 7QP).", MsgBoxStyle.Critical,
                            "Incorrect QSO Party Selection, In-State User")
                        DisplayOnce = True
                    End If
                    Dim s As String
                    s = "Log the complete DE, IN, NEWE, and 7QP county exchanges." & vbCr & vbCr &
                        "Submit the same log to all QSO parties."
                    Station.EntryWindowFor(1).NIMBAppendTextInvoke(s, ForeColorFor(AppStyles.GridAlternateColor), True)
                    DisplayOnce = True
                End If

                ' The list name does not depend on MyStateContest for this subtype.
                Return "16S0P"
            Case "NEWE"
                If MyStateContest(Nothing) Then
                    If DisplayOnce = False AndAlso MainEntryWindow IsNot Nothing Then
                        Dim s As String
                        s =
                            "Counties logged in the DE, IN, and 7QP QSO parties will be automatically mapped to the correct state." & vbCr & vbCr &
                            "Log the complete DE, IN, and 7QP county exchanges. Submit the same log to the other QSO parties."
                        Station.EntryWindowFor(1).NIMBAppendTextInvoke(s,
                                                                       ForeColorFor(AppStyles.GridAlternateColor), True)
                        DisplayOnce = True
                    End If
                    Return "50SNEInSt"
                Else
                    Return "50S14PNEW"
                End If
            Case "7QP"
                If MyStateContest(Nothing) Then
                    If DisplayOnce = False AndAlso MainEntryWindow IsNot Nothing Then
                        Dim s As String
                        s =
                            "Counties logged in the DE, IN, and NEWE QSO parties will be automatically mapped to the correct state." & vbCr & vbCr &
                            "Log the complete DE, IN, and NEWE county exchanges. Submit the same log to the other QSO parties."
                        Station.EntryWindowFor(1).NIMBAppendTextInvoke(s,
                                                                       ForeColorFor(AppStyles.GridAlternateColor), True)
                        DisplayOnce = True
                    End If
                    Return "50s7QInSt"
                Else
                    Return "50S13P7QP"
                End If
            ' PA also takes part in per-band QSO numbering in IsQsoNumbersByBand.
            Case "PA", "NV"
                Return "71SEC13WB"
            Case "OH"
                Return "50S11P"
            Case "LA"
                Return "50S13PLA"
            Case "ON"
                Return "50S14PON"
            Case "QC"
                Return "50S14PQC"
            ' Any subtype not named above, including an empty one, falls through to this default
            ' list.
            Case Else
                Return "50SDC14P"
        End Select

    End Function


End Class

End Namespace
