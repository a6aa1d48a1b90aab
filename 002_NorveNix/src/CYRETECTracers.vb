''' <summary>
''' The three tracers write through a TraceSource of their own name, so the application's config
''' (system.diagnostics, sources "CYRETECTracer", "CYRETECPerformanceTracer",
''' "CYRETECSqlitePerformanceTracer") picks the listeners. Nothing is written until Enabled is set;
''' the program sets it at start from the [Tracing] section of its INI file.
''' </summary>
Public NotInheritable Class CYRETECTracer
    Private Shared ReadOnly source As New TraceSource("CYRETECTracer", SourceLevels.All)
    Public Shared Property Enabled As Boolean
    Public Shared Sub Information(format As String, ParamArray args As Object())
        TraceWriter.Write(source, Enabled, TraceEventType.Information, format, args)
    End Sub
    Public Shared Sub Warning(format As String, ParamArray args As Object())
        TraceWriter.Write(source, Enabled, TraceEventType.Warning, format, args)
    End Sub
    Public Shared Sub [Error](format As String, ParamArray args As Object())
        TraceWriter.Write(source, Enabled, TraceEventType.Error, format, args)
    End Sub
End Class

Public NotInheritable Class CYRETECPerformanceTracer
    Private Shared ReadOnly source As New TraceSource("CYRETECPerformanceTracer", SourceLevels.All)
    Public Shared Property Enabled As Boolean
    Public Shared Sub Information(format As String, ParamArray args As Object())
        TraceWriter.Write(source, Enabled, TraceEventType.Information, format, args)
    End Sub
    Public Shared Sub Warning(format As String, ParamArray args As Object())
        TraceWriter.Write(source, Enabled, TraceEventType.Warning, format, args)
    End Sub
    Public Shared Sub [Error](format As String, ParamArray args As Object())
        TraceWriter.Write(source, Enabled, TraceEventType.Error, format, args)
    End Sub
End Class

Public NotInheritable Class CYRETECSqlitePerformanceTracer
    Private Shared ReadOnly source As New TraceSource("CYRETECSqlitePerformanceTracer", SourceLevels.All)
    Public Shared Property Enabled As Boolean
    Public Shared Sub Information(format As String, ParamArray args As Object())
        TraceWriter.Write(source, Enabled, TraceEventType.Information, format, args)
    End Sub
    Public Shared Sub Warning(format As String, ParamArray args As Object())
        TraceWriter.Write(source, Enabled, TraceEventType.Warning, format, args)
    End Sub
    Public Shared Sub [Error](format As String, ParamArray args As Object())
        TraceWriter.Write(source, Enabled, TraceEventType.Error, format, args)
    End Sub
End Class

Friend Module TraceWriter
    Sub Write(source As TraceSource, enabled As Boolean, eventType As TraceEventType, format As String, args As Object())
        ' Without arguments the text is written as it is, so braces in a message need no escaping.
        If enabled Then
            source.TraceEvent(eventType, 0, If(args Is Nothing OrElse args.Length = 0, format, String.Format(format, args)))
            source.Flush()
        End If
    End Sub
End Module
