' Collection-level events for abort requests and completion, each paired with an On* method that
' takes only the event arguments.
Imports System.ComponentModel

Namespace INTERFACEs

    Public Interface IThreadExCollectionEvent

        Event _EAbortRequested(ByVal sender As Object, ByVal e As CancelEventArgs)
        Sub OnAbortRequested(ByVal e As CancelEventArgs)
        Event _ERunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Sub OnRunWorkerCompleted(ByVal e As RunWorkerCompletedEventArgs)

        ''' <summary>
        ''' Delegate types that match the two On* subs, so those methods can be held and invoked
        ''' through a delegate.
        ''' </summary>
        Delegate Sub OnAbortRequestedDelegate(ByVal e As CancelEventArgs)
        Delegate Sub OnCompletedDelegate(ByVal e As RunWorkerCompletedEventArgs)

    End Interface

End Namespace
