' Worker events built on BackgroundWorker argument types: DoWork, ProgressChanged and
' RunWorkerCompleted. An abort request uses CancelEventArgs, whose Cancel property handlers can
' set.
Imports System.ComponentModel

Namespace INTERFACEs

    Public Interface IThreadExEvent

        ''' <summary>
        ''' Each event takes a sender and arguments, while its paired On* sub takes only the
        ''' arguments, leaving the sender to whatever raises the event.
        ''' </summary>
        Event _EDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Sub OnDoWork(ByVal e As DoWorkEventArgs)
        Event _EProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Sub OnProgressChanged(ByVal e As ProgressChangedEventArgs)
        Event _ERunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Sub OnRunWorkerCompleted(ByVal e As RunWorkerCompletedEventArgs)
        Event _EAbortRequested(ByVal sender As Object, ByVal e As CancelEventArgs)
        Sub OnAbortRequested(ByVal e As CancelEventArgs)

        ''' <summary>
        ''' The four delegates with the sender-plus-arguments shape match the four events, one per
        ''' event.
        ''' </summary>
        Delegate Sub DoAbortRequestedDelegate(ByVal sender As Object, ByVal e As CancelEventArgs)
        Delegate Sub DoProgressDelegate(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Delegate Sub DoRunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Delegate Sub DoWorkDelegate(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        ''' <summary>
        ''' The argument-only delegates match the four On* subs. The abort and completion delegates
        ''' repeat names declared in IThreadExCollectionEvent but are separate nested types.
        ''' </summary>
        Delegate Sub OnAbortRequestedDelegate(ByVal e As CancelEventArgs)
        Delegate Sub OnCompletedDelegate(ByVal e As RunWorkerCompletedEventArgs)
        Delegate Sub OnDoWorkDelegate(ByVal e As DoWorkEventArgs)
        Delegate Sub OnProgressChangedDelegate(ByVal e As ProgressChangedEventArgs)

    End Interface

End Namespace
