Imports System.Math
Imports AlleRel
Imports AlleRel.K3LPTR

Namespace AlleRel.Net
Partial Class CQSOpartyNr
    Inherits IContest

    ''' <summary>
    ''' In SQL, AND binds tighter than OR, so each query reads as (type = 'QSOPARTY' and SubType =
    ''' x) or type = list, with no parentheses needed.
    ''' </summary>
    Friend Overrides Function ExchLookupQuery() As String
        Dim strLookupQuery As String

        Select Case Api.SubType
            Case "IN7QPNE"
                strLookupQuery =
            "Select Key from lookup where type = 'QSOPARTY' and SubType = 'IN7QPNE'"
            ' These four subtypes share the combined IN7QPNE key set rather than keys under their
            ' own subtype.
            Case "IN", "NEWE", "7QP", "DE"
                If MyStateContest(Nothing) Then
                    strLookupQuery =
            $"Select Key from lookup where type = 'QSOPARTY' and SubType = '{"IN7QPNE"}' or type = '{SharedCode.UCase(StateProvinceListName)}'"
                Else
                    strLookupQuery =
            "Select Key from lookup where type = 'QSOPARTY' and SubType = 'IN7QPNE'"
                End If
            ' QC and ON in-state queries also pull in each other's QSOPARTY keys alongside the
            ' state/province list.
            Case "QC"
                If MyStateContest(Nothing) Then
                    strLookupQuery =
        $"Select Key from lookup where type = 'QSOPARTY' and SubType = '{Api.SubType}' or type = 'QSOPARTY' and SubType = '{"ON"}' or type = '{SharedCode.UCase(StateProvinceListName)}'"
                Else
                    strLookupQuery =
            $"Select Key from lookup where type = 'QSOPARTY' and SubType = '{Api.SubType}'"
                End If
            Case "ON"
                If MyStateContest(Nothing) Then
                    strLookupQuery =
        $"Select Key from lookup where type = 'QSOPARTY' and SubType = '{Api.SubType}' or type = 'QSOPARTY' and SubType = '{"QC"}' or type = '{SharedCode.UCase(StateProvinceListName)}'"
                Else
                    strLookupQuery =
            $"Select Key from lookup where type = 'QSOPARTY' and SubType = '{Api.SubType}'"
                End If
            ' Any other subtype, including one with no lookup rows, gets a query on its own
            ' SubType, which may simply return no keys.
            Case Else
                If MyStateContest(Nothing) Then
                    strLookupQuery =
    $"Select Key from lookup where type = 'QSOPARTY' and SubType = '{Api.SubType}' or type = '{SharedCode.UCase(StateProvinceListName)}'"
                Else
                    strLookupQuery =
                        $"Select Key from lookup where type = 'QSOPARTY' and SubType = '{Api.SubType}'"
                End If

        End Select

        Return strLookupQuery
    End Function
    Friend Overrides Function SCPTextBoxName() As String
        Return "EXCHANGE1"
    End Function
    ''' <summary>
    ''' Returns True early for rover mode and for any subtype not listed, so only listed subtypes
    ''' are actually checked.
    ''' </summary>
    Friend Overrides Function IsExchTextValid(Str As String) As Boolean
        Dim tempStr As String
        tempStr = Trim(Str)
        Dim InputArray() As String
        Dim Validdxcc = True
        Dim ValidateDx As Boolean = False


        ' ValidateDx is True only for stations whose country prefix is none of K, VE, KL or KH6;
        ' it lets them send "DX", or for some subtypes their own prefix, instead of a location.
        If Station.MyCountry.CountryPrefix <> "K" _
        AndAlso Station.MyCountry.CountryPrefix <> "VE" _
        AndAlso Station.MyCountry.CountryPrefix <> "KL" _
        AndAlso Station.MyCountry.CountryPrefix <> "KH6" Then
            ValidateDx = True
        End If

        ' Rover mode accepts any text without checking.
        If Api.IsRoverMode Then Return True

        Select Case Api.SubType
            ' Only in-state operators can pass; out-of-state entries fall through to Return False.
            ' The first word may be a slash-separated list of locations.
            Case "IN", "NEWE", "7QP"
                If MyStateContest(Nothing) Then
                    If FirstToken(tempStr, " ").Contains("/") Then
                        InputArray = Split(FirstToken(tempStr, " "), "/")
                        For I As Integer = 0 To UBound(InputArray)
                            ' A three-letter later part borrows the first two letters of the first
                            ' part, so "ABCDE/XYZ" is checked as ABCDE and ABXYZ.
                            If I > 0 AndAlso InputArray(I).Length = 3 Then
                                InputArray(I) = Left(InputArray(0), 2) & InputArray(I)
                            End If
                            ' The loop keeps going after a miss, but any single unknown part makes
                            ' the whole exchange invalid.
                            If ValidateInLookup("QSOPARTY", InputArray(I), Api.ContestSubType, False).Length = 0 Then Validdxcc = False
                        Next
                        Return Validdxcc
                    End If
                    Return ValidateInLookup("QSOPARTY", FirstToken(tempStr, " "), Api.ContestSubType, False).Length > 0
                End If
                Return False
            Case "PA"
                InputArray = Split(tempStr, " ")
                ' Exactly two words are required; a double space makes Split yield an extra empty
                ' element and fails this check.
                If UBound(InputArray) <> 1 Then Return False
                If FirstToken(tempStr, " ") <> "#" AndAlso _
                            FirstToken(tempStr, " ") <> "001" Then Return False
                If MyStateContest(Nothing) Then
                    If LastToken(tempStr, " ").Contains("/") Then
                        InputArray = Split(LastToken(tempStr, " "), "/")
                        For I As Integer = 0 To UBound(InputArray)
                            If ValidateInLookup("QSOPARTY", InputArray(I), Api.ContestSubType, False).Length = 0 Then Validdxcc = False
                        Next
                        Return Validdxcc
                    End If
                    Return ValidateInLookup("QSOPARTY", LastToken(tempStr, " "), Api.ContestSubType, False).Length > 0
                End If
                ' Out-of-state operators send a state/province, or "DX" when ValidateDx allows it.
                If ValidateDx = True AndAlso LastToken(tempStr, " ") = "DX" Then Return True
                Return ValidateInLookup(StateProvinceListName, _
                                                LastToken(tempStr, " "), "", False).Length > 0
            Case "IN7QPNE"
                ' In-state operators are always rejected here; here "DX" must be the whole trimmed
                ' text, not just the last word.
                If MyStateContest(Nothing) Then Return False
                If ValidateDx = True AndAlso tempStr = "DX" Then Return True
                Return ValidateInLookup("50S13P7QP", _
                                                LastToken(tempStr, " "), "", False).Length > 0
            ' DE accepts in-state operators only, checking the last word against QSOPARTY.
            Case "DE"
                If MyStateContest(Nothing) Then
                    Return ValidateInLookup("QSOPARTY", LastToken(tempStr, " "), Api.ContestSubType, False).Length > 0
                End If
                Return False
            Case "ME"
                ' ME tests Api.ARRLSection rather than MyStateContest to decide in-state.
                If Api.ARRLSection = "ME" Then
                    Return ValidateInLookup("QSOPARTY", LastToken(tempStr, " "), Api.ContestSubType, False).Length > 0
                End If
                If ValidateDx = True AndAlso LastToken(tempStr, " ") = "DX" Then Return True
                Return ValidateInLookup(StateProvinceListName, _
                                                LastToken(tempStr, " "), "", False).Length > 0
            Case "AL", "AZ", "AR", "BC", "CO", "CT", "FL", "GA", "HI", "IA", _
            "ID", "IL", "KS", "KY", "LA", "MCC", "MD", "MN", "MO", "MS", _
            "MI", "MT", "NC", "ND", "NE", "NH", "NJ", "NM", "NV", "NY", _
            "OH", "OK", "ON", "QC", "SC", "SD", "TN", "TX", "VT", _
            "WA", "WI", "WV"
                If MyStateContest(Nothing) Then
                    Return ValidateInLookup("QSOPARTY", LastToken(tempStr, " "), Api.ContestSubType, False).Length > 0
                Else
                    Select Case Api.SubType
                        ' For these subtypes a DX station sends its own country prefix, e.g. a
                        ' station with prefix "DL" entering "DL", instead of "DX".
                        Case "AL", "AZ", "ID", "IL", "MD", "SD", "CO", "FL", _
                            "LA", "MS", "ND", "OK", "ON", "TN", "TX", "WA", "WI", "WV"
                            If ValidateDx = True AndAlso LastToken(tempStr, " ") = Station.MyCountry.CountryPrefix Then Return True
                            Return ValidateInLookup(StateProvinceListName, _
                                                            LastToken(tempStr, " "), "", False).Length > 0
                        Case Else
                            If ValidateDx = True AndAlso LastToken(tempStr, " ") = "DX" Then Return True
                            Return ValidateInLookup(StateProvinceListName, _
                                                LastToken(tempStr, " "), "", False).Length > 0
                    End Select
                End If
            ' Same two-word "# location" or "001 location" shape as PA, but without
            ' slash-separated location lists.
            Case "CA", "MAQP", "VA"
                InputArray = Split(tempStr, " ")
                If UBound(InputArray) <> 1 Then Return False
                If FirstToken(tempStr, " ") <> "#" AndAlso _
                            FirstToken(tempStr, " ") <> "001" Then Return False
                If MyStateContest(Nothing) Then Return ValidateInLookup("QSOPARTY", LastToken(tempStr, " "), Api.ContestSubType, False).Length > 0
                If ValidateDx = True AndAlso LastToken(tempStr, " ") = "DX" Then Return True
                Return ValidateInLookup(StateProvinceListName, _
                                                LastToken(tempStr, " "), "", False).Length > 0
            Case Else
                Return True
        End Select
    End Function
End Class
End Namespace
