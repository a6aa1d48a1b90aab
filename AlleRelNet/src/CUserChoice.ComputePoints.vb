' Computes the point value of one contact for a user-defined contest and maps its exchange to the
' section field. Scoring builds a multiplier from whichever time, mode, band, continent, country
' and category settings are configured. It combines two base point routines according to the bonus
' mode and zeroes points for recent duplicates. While the wait cursor is shown, the lookup of a
' suffix for each contact and the duplicate check behave differently.
Option Strict Off
Option Explicit On

Imports System.Timers
Imports InitLib
Imports System.Windows.Forms
Imports MMTTYClient
Imports NorveNix
Imports System.Threading.Thread

Namespace AlleRel.Net
Partial Friend Class CUserChoice
    Inherits IContest

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim crtPoints As Integer = 0
        ' Callsigns shorter than three characters score zero.
        If Len(c.CallSign) < 3 Then Return crtPoints

        ' With the wait cursor shown, each contact gets the suffix taken from the previous
        ' contact, because LastCallSuff is set before tmpStringSuff is refreshed. The first
        ' contact gets "QRP", and IsFirstTime resets once the cursor changes.
        If UseLastCallSuff = True Then
            If Cursor.Current = Cursors.WaitCursor Then
                If IsFirstTime = True Then
                    LastCallSuff = "QRP"
                Else
                    LastCallSuff = tmpStringSuff
                End If
                tmpStringSuff = GetLastCallSuff(c.CallSign)
                IsFirstTime = False
            Else
                IsFirstTime = True
            End If

            c.GridSquare = LastCallSuff
        End If

        ' Each configured factor multiplies in, so band 2 and mode 1.5 give 3. Any configured
        ' factor also forces recomputation.
        Dim myMult As Single = 1
        If (CPointsMultAtTimeLocal <> "") Or (CPointsMultAtTimeGMT <> "") Then
            myMult = CalcPointsMultAtTime(c)
            CForceComputePoints = True
        End If

        If CPointsMultByMode <> "" Then
            myMult = myMult * CalcPointsMultByMode(c)
            CForceComputePoints = True
        End If

        If CPointsMultByBand <> "" Then
            myMult = myMult * CalcPointsMultByBand(c)
            CForceComputePoints = True
        End If

        If CPointsMultByContinent <> "" Then
            myMult = myMult * CalcPointsMultByContinent(c)
            CForceComputePoints = True
        End If

        If CPointsMultByCountry <> "" Then
            myMult = myMult * CalcPointsMultByCountry(c)
            CForceComputePoints = True
        End If

        If CPointsMultByCategory <> "" Then
            myMult = myMult * CalcPointsMultByCategory(c)
            CForceComputePoints = True
        End If

        ' Stored nonzero points are reused only when no factor was configured, and the force flag
        ' is cleared after each recomputation.
        If (CForceComputePoints = False) And (c.Points <> 0) Then
            Return c.Points
        Else
            CForceComputePoints = False
            crtPoints = 0
            Dim crtName As String = ""

            If Len(c.CallSign) < 3 Then
                Return crtPoints
            End If

            ' Example with CompPoints2 = 2, CompPoints1 = 3 and myMult = 2: AddBonus gives 2 + 6 =
            ' 8 and MultBonus gives 2 × 3 × 2 = 12. Single results are rounded to Integer.
            crtPoints = CompPoints2(c)
            If (crtPoints = 0) Then
                crtPoints = (CompPoints1(c) * myMult)
            Else

                Select Case True
                    Case AddBonus
                        crtPoints = (crtPoints + (CompPoints1(c) * myMult))
                    Case MultBonus
                        crtPoints = (crtPoints * (CompPoints1(c)) * myMult)
                    Case c.Callsign = "N0CALL"
                        crtPoints = (crtPoints * myMult)
                    Case Else
                        crtPoints = (crtPoints * myMult)
                End Select

            End If

            ' Skipped when AllowableTime is zero or the wait cursor shows. The mode is passed only
            ' when ThisMode is set, and contacts already marked as dupes are not rechecked.
            If CDupeQSOMinutesAgo <> "" Then
                If AllowableTime = 0 Then GoTo SkipNotDupe
                If Cursor.Current = Cursors.WaitCursor Then
                    GoTo SkipNotDupe
                End If

                If ThisMode = True Then
                    crtName = c.Mode
                End If
                If Not c.IsDupe Then
                    If DBSupport.IsDupeQSOMinutesAgo(c.Callsign, c.Freq, GMTNow, AllowableTime, CompareToSecond, IgnoreBand, InfoStatus, crtName) Then
                        crtPoints = 0
                    End If
                End If
            End If

            ' One-shot flag that zeroes only this contact's points.
            If ResetBonus = True Then
                ResetBonus = False
                crtPoints = 0
            End If

        End If
SkipNotDupe:
        Return crtPoints

    End Function

    ''' <summary>
    ''' The received exchange is trimmed and kept in Sect, which RcvdExch reads back.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Sect = Trim(aStr)
    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch()
    End Function
    Friend Overrides Function SectionADIFName() As String
        ' ADIF field name used for the section value.
        SectionADIFName = "SECTION"
    End Function
End Class
End Namespace
