''' <summary>Where the started entry window takes its first keys.</summary>
<Collection("Logger")>
Public Class EntryWindowStartTests
    Private ReadOnly logger As StartedLogger

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
    End Sub

    <Fact>
    Public Sub TheStartedWindowTakesItsFirstKeysInTheCallBox()
        Dim w As EntryWindow = logger.Window
        Assert.Same(w.CallSign, logger.OnUi(Function() w.ActiveControl))
    End Sub
End Class
