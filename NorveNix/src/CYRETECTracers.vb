''' <summary>
''' The three tracers write through a TraceSource of their own name, so the application's config
''' (system.diagnostics, sources "CYRETECTracer", "CYRETECPerformanceTracer",
''' "CYRETECSqlitePerformanceTracer") picks the listeners. Nothing is written until Enabled is set;
''' the program sets it at start from the [Tracing] section of its INI file.
''' </summary>
Public NotInheritable Class CYRETECTracer
    Inherits CYRETECTracerBase(Of CYRETECTracer)
End Class

Public NotInheritable Class CYRETECPerformanceTracer
    Inherits CYRETECTracerBase(Of CYRETECPerformanceTracer)
End Class

Public NotInheritable Class CYRETECSqlitePerformanceTracer
    Inherits CYRETECTracerBase(Of CYRETECSqlitePerformanceTracer)
End Class

''' <summary>
''' What the three tracers share; each closed type (one per tracer) has its own source, named after
''' the tracer class, and its own Enabled.
''' </summary>
Public MustInherit Class CYRETECTracerBase(Of TTracer)
    Private Shared ReadOnly source As New TraceSource(GetType(TTracer).Name, SourceLevels.All)
    Public Shared Property Enabled As Boolean
    ''' <summary>Where the tracer writes, besides what the application's config names.</summary>
    Public Shared ReadOnly Property Listeners As TraceListenerCollection
        Get
            Return source.Listeners
        End Get
    End Property
    Public Shared Sub Information(format As String, ParamArray args As Object())
        Write(TraceEventType.Information, format, args)
    End Sub
    Public Shared Sub Warning(format As String, ParamArray args As Object())
        Write(TraceEventType.Warning, format, args)
    End Sub
    Public Shared Sub [Error](format As String, ParamArray args As Object())
        Write(TraceEventType.Error, format, args)
    End Sub

    Private Shared Sub Write(eventType As TraceEventType, format As String, args As Object())
        ' Without arguments the text is written as it is, so braces in a message need no escaping.
        If Enabled Then
            source.TraceEvent(eventType, 0, If(args Is Nothing OrElse args.Length = 0, format, String.Format(format, args)))
            source.Flush()
        End If
    End Sub
End Class
