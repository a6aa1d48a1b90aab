' A contest plug-in whose settings all come from the UserDefContest values rather than from fixed
' code. Initialize must run first: it stores the API, registers the contest with those values, and
' derives PowerMult from a comma-separated list of power-category labels, each followed by a
' number, matched against the station's power category. The overridden queries then return the
' matching UserDefContest fields directly.
Option Strict Off
Option Explicit On

Imports AlleRel.Net.SharedCode

Namespace AlleRel.Net
Partial Friend Class CUserChoice
    Inherits IContest

    Private AddBonus As Boolean
    Private MultBonus As Boolean

    Private LastSatName As String
    ''' <summary>
    ''' Set once, when the object is constructed, from GMTNow().
    ''' </summary>
    Private LastContactTS_2 As Date = GMTNow()
    Private UseLast2L As Boolean = False
    Private Last2L As String = ""
    Private UseLastCallSuff As Boolean = False
    Private LastCallSuff As String = ""

    ''' <summary>
    ''' DateTime.Parse on a time-only string fills in the current date, so these four begin and end
    ''' values start at midnight of the day the object is created.
    ''' </summary>
    Public PointsMultAtTimeLocalBegin As DateTime = DateTime.Parse("00:00:00")
    Public PointsMultAtTimeLocalEnd As DateTime = DateTime.Parse("00:00:00")
    Public PointsMultAtTimeGMTBegin As DateTime = DateTime.Parse("00:00:00")
    Public PointsMultAtTimeGMTEnd As DateTime = DateTime.Parse("00:00:00")
    Dim AllowableTime As Short = 0
    Dim CompareToSecond As Boolean = True
    Dim IgnoreBand As Boolean = False
    Dim InfoStatus As Boolean = True
    Dim ThisMode As Boolean = False
    Private VarsSet As Boolean = False
    Private Mult1 As Single
    Private Mult2 As Single
    Private Mult3 As Single
    Private LastEntryWindowinfo(5) As String
    Private FoundString As String
    ''' <summary>
    ''' Stays 1 unless Initialize finds a label that matches the station's power category.
    ''' </summary>
    Private PowerMult As Single = 1
    Private IsFirstTime As Boolean = True
    Private tmpStringSuff As String = ""

    Private ResetBonus As Boolean = False

    Public Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = UserDefContest.CMultWindowType
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Val gives 0 for text that is not numeric, so a blank points value registers as 0 points;
        ' CShort throws if the number falls outside the Short range.
        api.AddChgContest(UserDefContest.CName, UserDefContest.CDisplayName, UserDefContest.CCabrilloName, UserDefContest.CMode, UserDefContest.CDupeType, UserDefContest.CMultiplier1Name, UserDefContest.CMultiplier2Name, UserDefContest.CMultiplier3Name, UserDefContest.CPeriod, CShort(Val(UserDefContest.CPointsPerContact)), UserDefContest.CCabrilloVersion)
        UsesDigitalTimeRoutine = False
        If UserDefContest.CPowerMult <> "" Then
            ' The list is read as label,value pairs. For "QRP,3,HP,1", index 0 pairs "QRP" with
            ' "3", index 1 is skipped because "3" is numeric, and index 2 pairs "HP" with "1".
            Dim ary() As String = Split(UserDefContest.CPowerMult, ",")
            ' Pairing needs at least two elements, and the loop stops one element early so that
            ' ary(x + 1) always exists.
            If (UserDefContest.CPowerMult <> "" And UBound(ary) >= 1) Then
                For x = 0 To UBound(ary) - 1
                    If (Not IsNumeric(ary(x)) And IsNumeric(ary(x + 1))) Then
                        ' Labels are trimmed but the category is compared exactly, and "LP" and
                        ' "HP" map to "LOW" and "HIGH". A known label whose category does not
                        ' match leaves PowerMult unchanged, while an unknown label resets it to 1,
                        ' even after an earlier match.
                        Select Case True
                            Case Trim(ary(x)) = "QRPP"
                                If Station.CurrentContestInstance.PowerCategory = "QRPP" Then
                                    PowerMult = AddBonusPoints(ary(x + 1))
                                End If
                            Case Trim(ary(x)) = "QRP"
                                If Station.CurrentContestInstance.PowerCategory = "QRP" Then
                                    PowerMult = AddBonusPoints(ary(x + 1))
                                End If
                            Case Trim(ary(x)) = "LP"
                                If Station.CurrentContestInstance.PowerCategory = "LOW" Then
                                    PowerMult = AddBonusPoints(ary(x + 1))
                                End If
                            Case Trim(ary(x)) = "HP"
                                If Station.CurrentContestInstance.PowerCategory = "HIGH" Then
                                    PowerMult = AddBonusPoints(ary(x + 1))
                                End If
                            Case Else
                                PowerMult = 1
                        End Select
                    End If
                Next x
            End If
        End If

    End Sub


    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = UserDefContest.CShowMyCountryStations
    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = UserDefContest.CShowWarcBands
    End Function
    Friend Overrides Function ZoneType() As String
        ZoneType = UserDefContest.CZoneType
    End Function

    ''' <summary>
    ''' The aStr argument is ignored; the configured exchange string is always returned.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = UserDefContest.CSetSentExch
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = UserDefContest.CCQZoneMultContest
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = UserDefContest.CNumMults
    End Function

End Class
End Namespace
