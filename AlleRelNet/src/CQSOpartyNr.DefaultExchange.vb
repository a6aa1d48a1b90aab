' Builds the default exchange template for a family of state and provincial QSO-party subtypes and
' picks a Cabrillo format code for them. DefaultContestExchange puts an optional serial-number
' marker and name token first, then a location part. That location part depends on whether the
' station is inside the contest's own area (MyStateContest) and on the station's country prefix.
' GetDefaultExchange holds that two-stage choice for the AC and CP subtypes. The other branches
' write it out inline with small per-subtype differences.
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Imports AlleRel.Net.IniFile
Imports AlleRel.Net.QuickEntryDialogs

Namespace AlleRel.Net
Partial Class CQSOpartyNr
    Inherits IContest

    ''' <summary>
    ''' The match on api.SubType is exact, so only the listed codes give 99; any other value,
    ''' including an empty subtype, falls through to 1.
    ''' </summary>
    Friend Overrides Function CabrilloFormat() As Int16
        Select Case api.SubType
            Case "7QP", "AC", "AL", "AR", "AZ", "BC", "CA", "CO", "CP", "CT", "DE", "FL", "GA", "HI", "IA", "IL", "ID", "IN",
                 "IN7QPNE", "KS", "KY", "LA", "MAQP", "MARAC", "MCC", "MI", "MD", "ME",
                 "MN", "MO", "MS", "MT", "NC", "ND", "NE", "NEWE", "NH", "NJ", "NM", "NV", "NY", "OH", "OK", "ON", "PA", "QC", "SC", "SD", "TN", "TX", "VA", "VT", "WA", "WI", "WV"
                Return 99
        End Select

        Return 1
    End Function

    ''' <summary>
    ''' The parts are joined in a fixed order. With IsNR and IsName true, a "CA" subtype and a
    ''' non-home station with prefix "VE", the result is "# MYNAME? MY_PROV?". The location part is
    ''' appended without a separator, so only the marker and name supply their own trailing spaces.
    ''' ci is late-bound and must expose SubType.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim mst As String
        If IsNR() Then
            mst = "# "
        Else
            mst = ""
        End If
        If IsName() Then mst = mst & "MYNAME? "
        Select Case ci.SubType
            Case "AC"
                mst = mst & GetDefaultExchange(MyStateContest(ci), "MY_AC_Exch?", api.MyState, api.ARRLSection, "DX")
            ' For these subtypes, stations outside the K, KL and KH6 group send their country
            ' prefix itself, not a fixed "DX".
            Case "AZ", "IL", "AL", "SD", "TN"
                Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
                    Case "K", "KL", "KH6"
                        If MyStateContest(ci) Then
                            mst = mst & "MYCOUNTY?"
                        Else
                            mst = mst & api.mystate
                        End If
                    Case Else
                        mst = mst & AlleRelCommon.Station.MyCountry.CountryPrefix
                End Select
            Case "CA"
                If MyStateContest(ci) Then
                    mst = mst & "MYCOUNTY?"
                Else
                    Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
                        Case "K", "KL", "KH6"
                            mst = mst & api.mystate
                        Case "VE"
                            mst = mst & "MY_PROV?"
                        Case Else
                            mst = mst & "DX"
                    End Select
                End If
            Case "CP"
                mst = mst & GetDefaultExchange(MyStateContest(ci), "MY_CP_Exch?", api.MyState, api.ARRLSection, "DX")
            ' Non-home stations here always send the ARRL section, whatever their country.
            Case "PA", "NV"
                If MyStateContest(ci) Then
                    mst = mst & "MYCOUNTY?"
                Else
                    mst = mst & api.ARRLSection
                End If
            Case "MD"
                If MyStateContest(ci) Then
                    mst = mst & "MYCOUNTY?"
                Else
                    Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
                        Case "K", "KL", "KH6"
                            mst = mst & api.MyState
                        Case "VE"
                            mst = mst & "MY_PROV?"
                        Case Else
                            mst = mst & AlleRelCommon.Station.MyCountry.CountryPrefix
                    End Select
                End If
            ' This branch gives the same result as Case Else, county or MyState; plain "IN" also
            ' reaches that default.
            Case "IN7QPNE"
                If MyStateContest(ci) Then
                    mst = mst & "MYCOUNTY?"
                Else
                    mst = mst & api.MyState
                End If
            ' Inside the area, ON and QC use their own exchange tokens instead of "MYCOUNTY?".
            Case "ON"
                If MyStateContest(ci) Then
                    mst = mst & "MY_ON_Exch?"
                Else
                    Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
                        Case "K", "KL", "KH6"
                            mst = mst & api.mystate
                        Case Else
                            mst = mst & AlleRelCommon.Station.MyCountry.CountryPrefix
                    End Select
                End If
            Case "QC"
                If MyStateContest(ci) Then
                    mst = mst & "MY_QC_Exch?"
                Else
                    Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
                        Case "K", "KL", "KH6"
                            mst = mst & api.mystate
                        Case Else
                            mst = mst & "DX"
                    End Select
                End If
            ' Non-home stations in unlisted subtypes get api.mystate even when outside the K
            ' group.
            Case Else
                If MyStateContest(ci) Then
                    mst = mst & "MYCOUNTY?"
                Else
                    mst = mst & api.mystate
                End If
        End Select
        Return mst
    End Function

    ''' <summary>
    ''' The home-area flag is checked before the country, so a home station gets MyCountyStr
    ''' whatever its prefix. With no declared return type the result is Object, which the caller's
    ''' &amp; turns into a string.
    ''' </summary>
    Friend Function GetDefaultExchange(IsMyState As Boolean, ByVal MyCountyStr As String, StateStr As String, VE_Str As String, DX_Str As String)
        If IsMyState Then Return MyCountyStr
        Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
            Case "K", "KL", "KH6"
                Return StateStr
            Case "VE"
                Return VE_Str
            Case Else
                Return DX_Str
        End Select
    End Function

End Class
End Namespace
