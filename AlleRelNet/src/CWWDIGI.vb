' Scores two digital contests, FTC and WWDIGI, and picks the variant at each step from
' api.ContestName. A contact counts only in FT modes on allowed bands. SetMiscText derives the
' multiplier, which is the two-letter grid field, and each scoring, multiplier and error hook
' calls it first so c.MiscText is current before it is read. Points grow with the distance between
' grid centres, and the score is points times multipliers.
Imports AlleRel.SharedCode

Namespace AlleRel.Net
Class CWWDIGI
    Inherits IContest

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Stores the API reference that every other member reads, then registers both contest names
    ''' that api.ContestName is later compared against.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("FTC", "FT Challenge (XX1ABC/XX2DEF, December)", "FT-CHALLENGE", "DIGITAL", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("WWDIGI", "World Wide Digi DX ", "WW-DIGI", "DIGITAL", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ""

        End Get
    End Property

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        SetMiscText(c)
        ' An empty MiscText means SetMiscText rejected the grid, so the contact scores nothing.
        If c.MiscText = "" Then
            ComputePoints = 0
        Else
            ' ZZ00 marks a special event station. It earns a flat 1 point in FTC and 0 in WWDIGI,
            ' with no distance computed.
            If api.ContestName = "FTC" Then
                If c.GridSquare = "ZZ00" Then
                    Return 1
                End If
            Else
                If c.GridSquare = "ZZ00" Then
                    Return 0
                End If
            End If

            If IsWorkable(c) = False Then Return 0

            ' Appending "MM" to the first four characters picks the middle of the square, so
            ' distance runs centre to centre whatever grid length was entered.
            Dim myLoc As String = Left(Station.GridSquare, 4) + "MM" ' Using the middle of my grid
            Dim theirLoc As String = Left(c.Gridsquare, 4) + "MM" ' Using the center of their grid
            Dim d As Integer = DistanceFrom(LatFromGrid(myLoc), LongFromGrid(myLoc), LatFromGrid(theirLoc), LongFromGrid(theirLoc))

            ' One point for each full 3000 units of distance, plus one: d = 2999 gives 1, and d =
            ' 4500 gives Int(1.5) + 1 = 2.
            Return Int(d / 3000.0) + 1


        End If

    End Function

    Friend Function IsValidFTSigReport(ByRef c As Object) As Boolean
        IsValidFTSigReport = True
    End Function


    ''' <summary>
    ''' Accepts ZZ00 in any case and with surrounding spaces, and passes every other grid to
    ''' IsValidGridCheck.
    ''' </summary>
    Friend Function IsValidGridCheckZZ00(ByVal grid As String, ByVal length As Integer) As Boolean
        If Trim(UCase(grid)) = "ZZ00" Then
            Return True
        Else
            Return IsValidGridCheck(grid, length)
        End If
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Pads or cuts the received grid to exactly 7 characters, so "FN31" becomes "FN31"
        ' followed by three spaces.
        Return Left(c.GridSquare & "       ", 7)

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Left(Trim(api.ContestSentExch()) & "       ", 7)

    End Function


    Friend Overrides Function SectionADIFName() As String
        Return "GRID"

    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        SetMiscText(c)
        ' "EXIT" means the contact adds no multiplier. Field ZZ is excluded, so a ZZ00 station
        ' earns FTC points but is never a multiplier.
        If IsWorkable(c) = False Then
            Return "EXIT"
        Else
            If (c.MiscText = "" OrElse c.MiscText = "ZZ") Then
                Return "EXIT"
            Else
                ' Single quotes are doubled so the field stays one SQL literal, for example
                ' MiscText = 'FN'.
                Return String.Format("MiscText = '{0}'", Replace(CStr(c.MiscText), "'", "''"))
            End If

        End If

    End Function

    Private Sub SetMiscText(ByRef c As Object)
        ' Cleared first so that a grid which is no longer valid leaves no stale field behind.
        c.MiscText = ""
        If TypeOf c Is Contact Then
            If IsValidFTSigReport(c) = False Then Exit Sub
            If api.ContestName = "FTC" Then
                ' ZZ00 is used for "Special event station"
                ' Make empty grids ZZ00 because grid square is a mult for FTC
                If c.GridSquare = "" Then c.GridSquare = "ZZ00"
            End If
        End If

        If IsValidGridCheckZZ00(c.GridSquare, 4) = True Then
            ' The multiplier is the grid field: "JO62" gives "JO", and ZZ00 gives "ZZ".
            c.MiscText = Left(c.GridSquare, 2)

        End If

    End Sub

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        SetMiscText(c)
        ' SetMiscText has already turned an empty FTC grid into ZZ00, so such a grid is not
        ' flagged.
        If IsValidGridCheckZZ00(c.GridSquare, 4) = False Then
            Return "Grid range is: AA00 - RR99, or ZZ00"
        Else
            Return ""
        End If

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        With CType(CObj_Renamed, LogItems)
            ' The numbers are column widths. FTC adds report columns that match its "Sent Rcv
            ' Grid" frame text and its SNT/RCV entry fields.
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            If api.ContestName = "FTC" Then
                .Add(LogItem.LogItemNameType.SentReport, 500)
                .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            End If
            .Add(LogItem.LogItemNameType.GridSquare, 1000)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 350)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.Points, 600)
        End With

    End Sub


    Friend Overrides Function FrameText(ByRef c As Object) As String
        If api.ContestName = "FTC" Then
            Return "Sent Rcv Grid"
        Else
            Return "Grid"
        End If
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        With CType(CObj_Renamed, LogItems)

            If api.ContestName = "FTC" Then
                .Add(LogItem.LogItemNameType.SNTText, 450)
                .Add(LogItem.LogItemNameType.RCVText, 450)
            End If
            .Add(LogItem.LogItemNameType.GridSquareText, 900)
        End With

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Refreshes the multiplier field after the grid is typed.
        SetMiscText(c)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        SetMiscText(c)

    End Sub

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short
        If api.ContestName = "WWDIGI" Then
            Return 7
        Else
            Return 99
        End If
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim tmp As String = ""

        ' Builds fixed-width fields: own call 13, sent report 3, sent exchange 4, their call 13,
        ' received report 3, grid 4.
        tmp = api.StrPad(api.MyCall(), 13) & api.StrPad(c.SNT, 3) & api.StrPad(api.ContestSentExch(), 4) _
            & api.StrPad(c.Callsign, 13) & api.StrPad(c.RCV, 3) & api.StrPad(c.GridSquare, 4)

        Return tmp

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' Uses the first four characters of the station grid, or a prompt text when no grid is
        ' set.
        If Len(api.MyGridSquare()) > 0 Then
            Return Trim(Left(api.MyGridSquare(), 4))

        Else
            Return "4 digit Grid"

        End If
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' Allows only FT4, FT8 and FT2 on bands from 1.7 to 29, excluding 5, 10, 18 and 24. So 14
        ' passes and 18 fails.
        If c.mode <> "FT4" AndAlso c.mode <> "FT8" AndAlso c.mode <> "FT2" Then Return False
        If c.band > 29 Then Return False
        If c.band < 1.7 Then Return False
        If c.band = 5 Then Return False
        If c.band = 10 Then Return False
        If c.band = 18 Then Return False
        If c.band = 24 Then Return False

        Return True

    End Function


    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        If api.ContestName = "WWDIGI" Then
            ' With vbSaturday, Weekday numbers Saturday as 1 through Friday as 7, so subtracting
            ' it and adding 1 reaches the latest Saturday's midnight. The extra 0.5 day gives a
            ' Saturday 12:00 start, and FTC's 0.75 gives 18:00. For a Monday, -3 + 1.5 = -1.5 days
            ' lands on the previous Saturday noon.
            StartOfContest = dte.Date.AddDays(-1 * Weekday(dte, vbSaturday) + 1.5)
        Else
            StartOfContest = dte.Date.AddDays(-1 * Weekday(dte, vbSaturday) + 1 + 0.75)
        End If


    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        If api.ContestName = "WWDIGI" Then
            ' WWDIGI runs 24 hours to Sunday 12:00, and FTC runs 30 hours to Monday 00:00.
            Return StartOfContest(dte).AddDays(1)

        Else
            Return StartOfContest(dte).AddDays(1.25)

        End If
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' For example, 100 points with 20 multipliers gives 2000. The second and third multiplier
        ' counts are ignored.
        Return PointTotal * Mult1Count

    End Function

    Friend Overrides Function ScoreSqlString() As String

        ' Computes the same product in SQL from the multiplier flags and the points.
        Return "sum(IsMultiplier1) * sum(points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Mlt"
    End Function

End Class
End Namespace
