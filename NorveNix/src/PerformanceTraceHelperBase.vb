''' <summary>
''' Times one operation from construction until LogEnd or Dispose, and picks the log level by
''' comparing the duration with two limits.
''' </summary>
Public MustInherit Class PerformanceTraceHelperBase
    Implements IDisposable
    Private _timer As Stopwatch = Nothing
    Private _text As String = Nothing
    Private disposed As Boolean = False
    Private endLogged As Boolean = False
    Private warningLimitInMilliseconds As Long
    Private errorLimitInMilliseconds As Long
    Protected _enabled As Boolean = True
    Protected MustOverride Sub InternalInformation(ByVal format As String, ByVal ParamArray args As Object())
    Protected MustOverride Sub InternalWarning(ByVal format As String, ByVal ParamArray args As Object())
    Protected MustOverride Sub InternalError(ByVal format As String, ByVal ParamArray args As Object())
    '
    ' This is used when LogStart is not enabled. It is not doing much, but it needs to return
    ' something. We want the return value to look identical to the code when logging was
    ' enabled, but we want the code for when logging is not enabled to be fully optimized away.
    '
    Protected Sub New()
        ' This will return immediately, very cheap to call
        _timer = Stopwatch.StartNew()
        ' This will toggle to false. The reason we want to do this is to break on this line when debugging
        _enabled = False
    End Sub
    ''' <summary>
    ''' MyClass.New() runs first so the stopwatch is already running. The enabled flag it clears is
    ''' set again here. InternalInformation is overridable and runs before any derived constructor
    ''' body.
    ''' </summary>
    Protected Sub New(ByVal text As String, ByVal traceStart As Boolean, ByVal warningLimitInMilliseconds As Long, ByVal errorLimitInMilliseconds As Long)
        MyClass.New()
        _enabled = True
        _text = text
        Me.warningLimitInMilliseconds = warningLimitInMilliseconds
        Me.errorLimitInMilliseconds = errorLimitInMilliseconds
        If traceStart Then
            InternalInformation("Started: {0}", text)
        End If
    End Sub
    Public Sub LogEnd()
        ' Instances from the parameterless constructor have no text and zero limits, so they must
        ' never log.
        If Not _enabled Then
            Return
        End If
        ' Only the first LogEnd writes an entry. Later calls, including the one from Dispose, do
        ' nothing.
        If Not endLogged Then
            ' Dividing with / gives a Double, so fractions are kept: 12345 microseconds logs as
            ' 12.345 ms.
            LogTimeDependendEvent("Ended: {0}. Duration: {1} ms", _text, SharedCode.ElapsedMicroSeconds(_timer) / 1000)
            endLogged = True
        End If
    End Sub
    Public Sub LogEnd(ByVal additionalFormat As String, ByVal ParamArray additionalArgs As Object())
        If Not _enabled Then
            Return
        End If
        Dim additionalInformation = String.Format(additionalFormat, additionalArgs)
        If Not endLogged Then
            LogTimeDependendEvent("Ended: {0}. Duration: {1} ms, {2}", _text, SharedCode.ElapsedMicroSeconds(_timer) / 1000, additionalInformation)
            endLogged = True
        End If
    End Sub
    Public ReadOnly Property ElapsedMicroSeconds As Long
        Get
            Return (SharedCode.ElapsedMicroSeconds(_timer))
        End Get
    End Property
#Region "IDisposable Support"
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Me.disposed Then
            Me.LogEnd()
            Me.disposed = True
            ' Take yourself off the Finalization queue 
            ' to prevent finalization code for this object
            ' from executing a second time.
            GC.SuppressFinalize(Me)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' The level is judged on whole milliseconds, read again here. With limits 50 and 200, 49 ms is
    ''' information, 50 to 199 ms is a warning, and 200 ms and up is an error.
    ''' </summary>
    Private Sub LogTimeDependendEvent(format As String, ParamArray args As Object())
        Dim ms As Long = _timer.ElapsedMilliseconds
        If ms < warningLimitInMilliseconds Then
            InternalInformation(format, args)
            Return
        End If
        If ms < errorLimitInMilliseconds Then
            InternalWarning(format, args)
            Return
        End If
        InternalError(format, args)
    End Sub
End Class
