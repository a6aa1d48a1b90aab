' Module of graph routines; GraphUpdateGraph takes a target control, a goal value and an end time
' by reference and returns a DateTime.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Module Graphing
    Private Sub GraphSettingsValidate()
    End Sub
    Private Sub GraphSettingsSave()
    End Sub

    Private Sub GraphMenuClearChecks()
    End Sub

    Public Function GraphUpdateGraph(ByRef ThisPB As Control, _
                ByRef TheGoal As Short, _
                ByRef UpToTime As DateTime) As DateTime

    End Function

End Module
End Namespace
