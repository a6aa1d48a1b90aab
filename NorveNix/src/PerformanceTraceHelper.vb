Public Class PerformanceTraceHelper
    Inherits PerformanceTraceHelperBase
    Private Sub New()
    End Sub
    Private Sub New(text As String)
        ' Logs the start. Warns from 50 ms and errors from 200 ms.
        MyBase.New(text, True, 50, 200)
    End Sub
    ''' <summary>
    ''' The message is only formatted when the tracer is enabled. Otherwise the returned instance
    ''' still times but never logs.
    ''' </summary>
    Public Shared Function LogStart(ByVal format As String, ByVal ParamArray args As Object()) As PerformanceTraceHelper
        If CYRETECPerformanceTracer.Enabled Then
            Return New PerformanceTraceHelper(String.Format(format, args))
        Else
            Return New PerformanceTraceHelper()
        End If
    End Function
    Protected Overrides Sub InternalInformation(format As String, ParamArray args As Object())
        CYRETECPerformanceTracer.Information(format, args)
    End Sub
    Protected Overrides Sub InternalWarning(format As String, ParamArray args As Object())
        CYRETECPerformanceTracer.Warning(format, args)
    End Sub
    Protected Overrides Sub InternalError(format As String, ParamArray args As Object())
        CYRETECPerformanceTracer.[Error](format, args)
    End Sub
End Class
