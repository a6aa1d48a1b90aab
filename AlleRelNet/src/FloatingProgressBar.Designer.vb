Namespace AlleRel.Net
Partial Public Class FloatingProgressBar
    Inherits Form

    Private WithEvents _progressBar As ProgressBar
    Private _label As Label

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If _parentForm IsNot Nothing AndAlso Not _parentForm.IsDisposed Then
                _parentForm.Enabled = True
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
