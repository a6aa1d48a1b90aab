' Fills in a spot's or contact's section or state from its country prefix and the current
' contest's multiplier sheet type, prompts for bonus station callsigns, and classifies the contest
' instance's mode category. FindSect reads the global Station state and relies on prefix and
' callsign helpers in the AlleRel common module, such as WpxPrefixFromCall and the province and
' oblast lookups. The mode functions share one uppercased ModeCategory value but test it against
' different sets of names.
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports System.Net.Sockets
Imports AlleRel.Net.Providers

Namespace AlleRel.Net
    Partial Module AlleRelCommon

        ''' <summary>
        ''' SpotOrContact has no declared type, so its members (Sect, CountryPrefix, CallSign,
        ''' Comment, Country) are resolved late-bound at run time. It only ever writes Sect, and
        ''' leaves it unchanged when no branch matches.
        ''' </summary>
        Public Sub FindSect(SpotOrContact)

            ' A section that is already set is never overwritten, so calling this again on the
            ' same object is harmless.
            If Len(SpotOrContact.Sect) > 0 Then Exit Sub

            Dim MyMultSheet As String

            ' The sheet type is uppercased, so the equality and InStr tests below are effectively
            ' case-insensitive. InStr matches substrings, so any sheet name containing SEC, 48S,
            ' 49S or 50S takes those branches.
            MyMultSheet = UCase(Station.CurrentContest.contestobj.MultWindowType)

            Select Case SpotOrContact.CountryPrefix
                Case "JA"
                    Select Case MyMultSheet
                        Case "ANATOL", "BARTG", "VOLTA", "WAE"
                            ' Builds a call-area section from the last character of the WPX
                            ' prefix; if that prefix ends in 1, the section becomes JA1. The same
                            ' pattern is used for the other countries below.
                            SpotOrContact.Sect = "JA" & Right(WpxPrefixFromCall(SpotOrContact.CallSign), 1)
                    End Select
                Case "K"
                    If InStr(MyMultSheet, "SEC") > 0 Then
                        ' Comments containing "heard in" are skipped, so text naming where the
                        ' station was heard is not taken as its own section.
                        If Not SpotOrContact.Comment.tolower.contains("heard in") Then
                            SpotOrContact.Sect = SpotOrContact.SectionFromComment
                        End If

                    ElseIf InStr(MyMultSheet, "48S") > 0 Or InStr(MyMultSheet, "49S") > 0 Or InStr(MyMultSheet, "50S") > 0 Then
                        If Not SpotOrContact.Comment.tolower.contains("heard in") Then
                            SpotOrContact.Sect = SpotOrContact.StateFromComment
                        End If
                    Else
                        Select Case MyMultSheet
                            Case "ANATOL", "BARTG", "VOLTA", "WAE"
                                SpotOrContact.Sect = "K" & Right(WpxPrefixFromCall(SpotOrContact.CallSign), 1)
                        End Select
                    End If
                Case "KL"
                    If InStr(MyMultSheet, "SEC") > 0 Or InStr(MyMultSheet, "49S") > 0 Or InStr(MyMultSheet, "50S") > 0 Then
                        SpotOrContact.Sect = "AK"
                    End If
                Case "KH6"
                    If InStr(MyMultSheet, "SEC") > 0 Then
                        SpotOrContact.Sect = "PAC"
                    ElseIf InStr(MyMultSheet, "50S") > 0 Then
                        SpotOrContact.Sect = "HI"
                    End If
                Case "KH0", "KH1", "KH2", "KH3", "KH4", "KH5", "KH5K", "KH7K", "KH8", "KH8/s", "KH9"
                    If InStr(MyMultSheet, "SEC") > 0 Then
                        SpotOrContact.Sect = "PAC"
                    End If

                Case "KP2", "KP4"
                    If InStr(MyMultSheet, "SEC") > 0 Then
                        ' The section comes from the SECTION lookup, keyed on the Country object's
                        ' prefix rather than on the CountryPrefix being switched on.
                        SpotOrContact.Sect = ValidateInLookup("SECTION", SpotOrContact.Country.CountryPrefix, "", False)
                    End If
                Case "PY"
                    Select Case MyMultSheet
                        Case "WAE"
                            SpotOrContact.Sect = "PY" & Right(WpxPrefixFromCall(SpotOrContact.CallSign), 1)
                    End Select
                Case "TA"
                    Select Case MyMultSheet
                        Case "ANATOL"
                            SpotOrContact.Sect = "TA" & Right(WpxPrefixFromCall(SpotOrContact.CallSign), 1)
                    End Select
                Case "UA", "UA9", "RA", "RA9"
                    If InStr(MyMultSheet, "OBLAST") > 0 Then
                        SpotOrContact.Sect = UAOblastFromCallsign(SpotOrContact.CallSign)
                    ElseIf MyMultSheet = "WAE" Then
                        ' Under WAE, only stations whose Country prefix is UA9 get a call-area
                        ' section; other UA and RA stations keep an empty Sect.
                        If SpotOrContact.Country.CountryPrefix = "UA9" Then
                            SpotOrContact.Sect = "UA" & Right(WpxPrefixFromCall(SpotOrContact.CallSign), 1)
                        End If
                    End If
                Case "VE"
                    ' The contest-name tests are checked in this order, so SSCW and SSSSB use
                    ' sections even if the sheet type would also match a later branch.
                    If Station.CurrentContest.Name = "SSCW" Or Station.CurrentContest.Name = "SSSSB" Then
                        SpotOrContact.Sect = VESectionFromCallsign(SpotOrContact.CallSign)
                        ' Under SS, an ON section from the callsign is cleared rather than kept.
                        If SpotOrContact.Sect = "ON" Then SpotOrContact.Sect = ""
                    ElseIf (Left(Station.CurrentContest.Name, 6) = "ARRLDX" _
                            AndAlso Not Station.IsUSVE()) _
                            Or Station.CurrentContest.Name = "ARRLRTTY" _
                            Or Station.CurrentContest.Name = "FTROUNDUP" Then
                        SpotOrContact.Sect = VEProvinceFromCallsign(SpotOrContact.CallSign)
                    ElseIf Right(MyMultSheet, 1) = "P" And IsNumeric(Left(Right(MyMultSheet, 3), 2)) Or InStr(MyMultSheet, "SEC") > 0 Or InStr(MyMultSheet, "13P") > 0 Then
                        SpotOrContact.Sect = VEProvinceFromCallsign(SpotOrContact.CallSign)
                        ' In ARRL160, an ON province is cleared, leaving the section empty.
                        If Station.CurrentContest.Name = "ARRL160" Then
                            If SpotOrContact.Sect = "ON" Then SpotOrContact.Sect = ""
                        End If
                    Else
                        Select Case MyMultSheet
                            Case "ANATOL", "BARTG", "VOLTA", "WAE"
                                SpotOrContact.Sect = "VE" & Right(WpxPrefixFromCall(SpotOrContact.CallSign), 1)
                        End Select
                    End If
                Case "VK"
                    Select Case MyMultSheet
                        Case "ANATOL", "BARTG", "VOLTA", "WAE"
                            SpotOrContact.Sect = "VK" & Right(WpxPrefixFromCall(SpotOrContact.CallSign), 1)
                    End Select
                Case "ZL"
                    Select Case MyMultSheet
                        Case "VOLTA"
                            SpotOrContact.Sect = "ZL" & Right(WpxPrefixFromCall(SpotOrContact.CallSign), 1)
                    End Select
                Case "ZS"
                    Select Case MyMultSheet
                        Case "WAE"
                            SpotOrContact.Sect = "ZS" & Right(WpxPrefixFromCall(SpotOrContact.CallSign), 1)
                    End Select
            End Select
        End Sub

        Public Sub UpdateBonusStationCalls()
            ' In a QSO party with subtype PA, returns without prompting and leaves the bonus list
            ' as it is.
            If Station.CurrentContest.Name = "QSOPARTY" Then
                If Station.CurrentContestInstance.SubType = "PA" Then Exit Sub
            End If
            Dim result As String = InputBox(" The current bonus station callsigns are: " & BonusStationCallsign & vbCr & vbCr & _
                                            "Enter callsign of the bonus station(s). If more than " & _
                                            "one callsign, enter as a comma separated list." & vbCr & vbCr & _
                                            "If the Bonus station will be logged as fixed and mobile(/M), enter both " & _
                                            "callsigns. " & vbCr & vbCr & _
                                            "No input or Cancel will use the current list.")
            ' InputBox returns an empty string on Cancel or when nothing is typed, so the existing
            ' list is kept.
            If Len(result) = 0 Then Exit Sub
            ' Stores the whole entry uppercased as one comma-separated string; it is not split or
            ' checked here.
            BonusStationCallsign = UCase(result)

        End Sub
        Public Function IsModeCatgryMixed() As Boolean
            ' MIXED+DIG counts as mixed, so it also passes the two checks below.
            Select Case UCase(Station.CurrentContestInstance.ModeCategory)
                Case "MIXED", "MIXED+DIG"
                    Return True
                Case Else
                    Return False
            End Select
        End Function
        Public Function IsModeCatgryMixedOrDigital() As Boolean
            Select Case UCase(Station.CurrentContestInstance.ModeCategory)
                Case "MIXED", "MIXED+DIG", "DIGITAL"
                    Return True
                Case Else
                    Return False
            End Select
        End Function
        Public Function IsModeCatgryDigital() As Boolean
            Select Case UCase(Station.CurrentContestInstance.ModeCategory)
                ' RTTY and PSK count as digital here but fail IsModeCatgryMixedOrDigital, which
                ' accepts only MIXED, MIXED+DIG and DIGITAL.
                Case "DIGITAL", "MIXED+DIG", "RTTY", "PSK"
                    Return True
                Case Else
                    Return False
            End Select
        End Function

    End Module

End Namespace
