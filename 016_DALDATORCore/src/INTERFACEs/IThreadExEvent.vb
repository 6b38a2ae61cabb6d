' Worker-thread events that use the System.ComponentModel argument types DoWorkEventArgs,
' ProgressChangedEventArgs and RunWorkerCompletedEventArgs, plus a CancelEventArgs abort request.
' Each event is paired with an On* method that takes only the argument.
Imports System.ComponentModel

Namespace INTERFACEs

    Public Interface IThreadExEvent

        Event _EDoWork( _
            ByVal sender As Object, _
            ByVal e As DoWorkEventArgs _
        )
        Sub OnDoWork(ByVal e As DoWorkEventArgs)

        Event _EProgressChanged( _
            ByVal sender As Object, _
            ByVal e As ProgressChangedEventArgs _
        )
        Sub OnProgressChanged(ByVal e As ProgressChangedEventArgs)

        Event _ERunWorkerCompleted( _
            ByVal sender As Object, _
            ByVal e As RunWorkerCompletedEventArgs _
        )
        Sub OnRunWorkerCompleted(ByVal e As RunWorkerCompletedEventArgs)

        Event _EAbortRequested( _
            ByVal sender As Object, _
            ByVal e As CancelEventArgs _
        )
        Sub OnAbortRequested(ByVal e As CancelEventArgs)

        ''' <summary>
        ''' The Do* delegates carry the (sender, e) event shape and the On* delegates carry the
        ''' one-argument On* method shape, so either a handler or a raiser can be wrapped in a
        ''' delegate. OnAbortRequestedDelegate and OnCompletedDelegate repeat names and signatures
        ''' also declared on IThreadExCollectionEvent.
        ''' </summary>
        Delegate Sub DoAbortRequestedDelegate(ByVal sender As Object, ByVal e As CancelEventArgs)
        Delegate Sub DoProgressDelegate(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Delegate Sub DoRunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Delegate Sub DoWorkDelegate(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Delegate Sub OnAbortRequestedDelegate(ByVal e As CancelEventArgs)
        Delegate Sub OnCompletedDelegate(ByVal e As RunWorkerCompletedEventArgs)
        Delegate Sub OnDoWorkDelegate(ByVal e As DoWorkEventArgs)
        Delegate Sub OnProgressChangedDelegate(ByVal e As ProgressChangedEventArgs)

    End Interface

End Namespace
