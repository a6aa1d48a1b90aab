Public Class SqlitePerformanceTraceHelper
    Inherits PerformanceTraceHelperBase
    Private Sub New(text As String)
        ' No start entry is written. Warns from 10 ms and errors from 50 ms, tighter limits than
        ' the general helper.
        MyBase.New(text, False, 10, 50)
    End Sub
    Private Sub New()
    End Sub
    Public Shared Function LogStart(ByVal format As String, ByVal ParamArray args As Object()) As SqlitePerformanceTraceHelper
        ' Formatting is skipped entirely when this tracer is off.
        If CYRETECSqlitePerformanceTracer.Enabled Then
            Return New SqlitePerformanceTraceHelper(String.Format(format, args))
        Else
            Return New SqlitePerformanceTraceHelper()
        End If
    End Function
    Protected Overrides Sub InternalInformation(format As String, ParamArray args As Object())
        CYRETECSqlitePerformanceTracer.Information(format, args)
    End Sub
    Protected Overrides Sub InternalWarning(format As String, ParamArray args As Object())
        CYRETECSqlitePerformanceTracer.Warning(format, args)
    End Sub
    Protected Overrides Sub InternalError(format As String, ParamArray args As Object())
        CYRETECSqlitePerformanceTracer.Error(format, args)
    End Sub
End Class
