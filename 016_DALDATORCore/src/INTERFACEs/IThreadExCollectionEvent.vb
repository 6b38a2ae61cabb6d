' Thread-collection events: abort requests use CancelEventArgs, whose Cancel a handler can set,
' and completion uses RunWorkerCompletedEventArgs; each delegate matches one On* method's
' signature.
Imports System.ComponentModel

Namespace INTERFACEs

    Public Interface IThreadExCollectionEvent

        Event _EAbortRequested( _
            ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs _
        )
        Sub OnAbortRequested(ByVal e As CancelEventArgs)

        Event _ERunWorkerCompleted( _
            ByVal sender As Object, _
            ByVal e As RunWorkerCompletedEventArgs _
        )
        Sub OnRunWorkerCompleted(ByVal e As RunWorkerCompletedEventArgs)

        Delegate Sub OnAbortRequestedDelegate(ByVal e As CancelEventArgs)
        Delegate Sub OnCompletedDelegate(ByVal e As RunWorkerCompletedEventArgs)

    End Interface

End Namespace
