' Handles dupe timing and callsign details for a user-defined contest. InitVars turns the
' comma-separated CDupeQSOMinutesAgo setting into the shared fields AllowableTime,
' CompareToSecond, IgnoreBand, InfoStatus and ThisMode, then sets VarsSet. IsWorkableIfTime and
' RefreshSpots30sec pass those fields to IsDupeQSOMinutesAgo, the first for a single contact and
' the second for every spot flagged as a dupe. OblastFor uses IsPortable1 and the OBLAST lookup
' table to derive an oblast code from a callsign.
Option Explicit On

Imports System.Data.SQLite
Imports AlleRel.DBSupport
Imports AlleRel.Graphics
Imports AlleRel.SharedCode

Namespace AlleRel.Net
Partial Friend Class CUserChoice
    Inherits IContest


    Private Function GetLastLetter(ByRef c As Object) As String

        '' Return of last letter of the other guys call.
        '' Adjusted to remove prefixes.
        '' Used to identify same country for CW points in WPX type contests.


        If InStr(c.Callsign, "/") > 0 Then
            Dim TRX = CallExceptions(c.CallSign) 'Handles special cases of prefixed and suffixed calls
            GetLastLetter = Right(TRX, 1)
            ' A slash in the back half of the call marks a suffix, so it is cut off. For example,
            ' with TRX "DL1ABC/3" the slash is at 7 of 8 characters, 7/8 > 1/2, so TRX becomes
            ' "DL1ABC" and the letter is "C".
            If InStr(TRX, "/") > 0 AndAlso InStr(TRX, "/") / Len(TRX) > 1 / 2 Then
                TRX = Left(TRX, InStr(TRX, "/") - 1)
                GetLastLetter = Right(TRX, 1)
            End If
        Else
            GetLastLetter = Right(c.Callsign, 1)
        End If
    End Function

    Private Function IsWorkableIfTime(ByRef c As Object) As Boolean

        Dim ThisModeToCompare As String = ""
        ' Without the mode option an empty string is passed, so mode does not take part in the
        ' comparison.
        If ThisMode = True Then ThisModeToCompare = c.Mode

        '' Different call, use variables as configured.
        '' For same call, do not use freq or mode
        '' for the band duplicate test.

        If Station.FocusContact().CallSign = c.Callsign Then
            ' Button hit, relaxed checking
            If IsDupeQSOMinutesAgo(c.Callsign, c.Freq, GMTNow(), AllowableTime, CompareToSecond, IgnoreBand, InfoStatus, ThisModeToCompare) = False Then
                ' Returns whatever IsDupeQSOMinutesAgo reports. The only difference between the
                ' branches is that the focused contact passes InfoStatus, while other lookups
                ' always pass False.
                Return False
            Else
                Return True
            End If
        Else
            '' Auto lookup
            If IsDupeQSOMinutesAgo(c.Callsign, c.Freq, GMTNow(), AllowableTime, CompareToSecond, IgnoreBand, False, ThisModeToCompare) = False Then
                Return False
            Else
                Return True
            End If
        End If

    End Function
    Private Sub InitVars()

        ' Holds up to five settings in this order: minutes, compare-to-second, ignore-band,
        ' info-status and mode. Missing entries stay empty and fall back to the defaults below.
        Dim VarPtr(4) As String
        Dim s() As String

        s = Split(UserDefContest.CDupeQSOMinutesAgo, ",")
        For i = 0 To UBound(s)
            VarPtr(i) = Trim(s(i))
        Next

        ' Any value other than exactly "FALSE" becomes "TRUE", so this option and the info-status
        ' option default to on.
        If VarPtr(1) = "" Or VarPtr(1) <> "FALSE" Then
            VarPtr(1) = "TRUE"
        End If

        ' Any value other than exactly "TRUE" becomes "FALSE", so this option and the mode option
        ' default to off.
        If VarPtr(2) = "" Or VarPtr(2) <> "TRUE" Then
            VarPtr(2) = "FALSE"
        End If


        If VarPtr(3) = "" Or VarPtr(3) <> "FALSE" Then
            VarPtr(3) = "TRUE"
        End If

        If VarPtr(4) = "" Or VarPtr(4) <> "TRUE" Then
            VarPtr(4) = "FALSE"
        End If

        ' Val reads the leading number, so a minutes entry such as "10 " gives 10 and a
        ' non-numeric entry gives 0.
        AllowableTime = Val(VarPtr(0))
        CompareToSecond = VarPtr(1) = "TRUE"
        IgnoreBand = VarPtr(2) = "TRUE"
        InfoStatus = VarPtr(3) = "TRUE"
        ThisMode = VarPtr(4) = "TRUE"

        VarsSet = True

    End Sub
    Private Sub RefreshSpots30sec(ByRef c As Object)

        '' Mark Dupes

        Static T As Int64
        Dim CallLetter As String = ""
        Dim Dupe As Boolean
        ' Until InitVars has run, the timestamp keeps being reset, so the 29000-tick interval only
        ' starts counting once the settings are in place.
        If VarsSet = False Then T = TimeGetTime()

        ' The sweep only runs when the argument is not a Contact.
        If TypeName(c) <> "Contact" Then
            If TimeGetTime() - T > 29000 Then
                Dupe = False
                PacketManager.Col.ForEach(Sub(ps)
                                              If ps.IsDupe = True Then
                                                  ReleaseControl("NotCW", False)
                                                  If ThisMode = False Then
                                                      ' CallLetter is still empty at this point, so mode
                                                      ' is ignored here, matching IsWorkableIfTime.
                                                      If IsDupeQSOMinutesAgo(ps.CallSign, CStr(ps.Freq), GMTNow(), AllowableTime, CompareToSecond, IgnoreBand, False, CallLetter) = False Then
                                                          ' When a flagged spot is no longer a dupe, its flag
                                                          ' is cleared and the change is recorded.
                                                          Dupe = True
                                                          ps.IsDupe = False
                                                      End If
                                                  Else
                                                      If IsDupeQSOMinutesAgo(ps.CallSign, CStr(ps.Freq), GMTNow(), AllowableTime, CompareToSecond, IgnoreBand, False, ps.Mode) = False Then
                                                          Dupe = True
                                                          ps.IsDupe = False
                                                      End If
                                                  End If
                                              End If
                                          End Sub)
                T = TimeGetTime()
                ' Spot listeners are notified only if at least one dupe flag was cleared during
                ' this sweep.
                If Dupe = True Then
                    Station.RaiseSpotsRefreshed()
                End If
            End If
        End If

    End Sub


    Friend Function OblastFor(ByRef c As Object) As String
        Dim StringFromFile As String
        Dim CharCounter As Short

        ' Special prefixes and calls map straight to fixed codes without using the lookup table.
        If c.Country.CountryPrefix = "UA2" Then
            Return "KA"
        End If
        If c.Country.CountryPrefix = "R1MV" Then
            Return "MV"
        End If
        If c.Country.CountryPrefix = "R1FJ" Then
            Return "FJ"
        End If
        If Left$(c.Callsign, 4) = "R1AN" Then
            Return "AN"
        End If
        ' A "/ANT" suffix counts only for calls starting with "R" or for calls that IsRusU
        ' accepts.
        If Right$(c.Callsign, 4) = "/ANT" And (Left$(c.Callsign, 1) = "R" Or IsRusU(c)) Then
            Return "AN"
        End If
        If InStr(c.Callsign, "/") > 0 Then
            If IsPortable1(c) = False Then
                Return ""
            End If
            ' A slash four characters from the end marks a three-letter suffix, and such calls get
            ' no code.
            If Mid$(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then
                Return ""
            End If
            For CharCounter = 1 To Len(c.Callsign)
                If IsNumeric(Mid$(c.Callsign, CharCounter, 1)) = True Then Exit For
            Next
        Else
            For CharCounter = 1 To Len(c.Callsign)
                If IsNumeric(Mid$(c.Callsign, CharCounter, 1)) = True Then Exit For
            Next
        End If

        ' The key is the first digit plus the next character. For example, "RA3ABC" has its first
        ' digit at position 3, so the key is "3A".
        StringFromFile = ValidateInLookup("OBLAST", Mid$(c.Callsign, CharCounter, 2), "", False)

        Return StringFromFile

    End Function

    Friend Function IsPortable1(ByRef c As Object) As Boolean
        ' Only the two-character portable suffixes /P, /M and /A are accepted.
        Select Case Right$(c.Callsign, 2)
            Case "/P", "/M", "/A"
                Return True
            Case Else
                Return False
        End Select

    End Function
    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return UserDefContest.CSelfSpotAllowed
    End Function
End Class
End Namespace
