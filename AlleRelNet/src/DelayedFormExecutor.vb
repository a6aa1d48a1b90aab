' Holds a readiness check and an action to run on a form. Callers poll IsReadyForExecution and,
' once it returns True, call Execute with the form.
Namespace AlleRel.Net

    Public Class DelayedFormExecutor(Of T As CYRETECBaseForm)

        Public Delegate Sub FormExecuteDelegate(ByVal form As T)
        Public Delegate Function CheckIfReadyToExecuteDelegate() As Boolean

        Public Sub New(ByVal checkDelegate As CheckIfReadyToExecuteDelegate, ByVal executeDelegate As FormExecuteDelegate)
            _shouldCheckIsReadyToExecute = False

            _checkDelegate = checkDelegate

            _executeDelegate = executeDelegate

            _shouldCheckIsReadyToExecute = True
        End Sub

        Public Function IsReadyForExecution()
            If Not _shouldCheckIsReadyToExecute Then Return False
            Return Me._checkDelegate.Invoke 'invokes the checking code that will return true when its actually ready to send a command
        End Function

        Public Sub Execute(ByVal form As T)
            _executeDelegate.Invoke(form)
            ' Clearing the flag after the action makes IsReadyForExecution return False from then
            ' on without calling the check again, so each executor runs at most once.
            _shouldCheckIsReadyToExecute = False
        End Sub

        Private _shouldCheckIsReadyToExecute As Boolean = False

        Private _checkDelegate As CheckIfReadyToExecuteDelegate
        Private _executeDelegate As FormExecuteDelegate

    End Class

End Namespace
