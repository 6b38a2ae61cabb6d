' Read-only worker state: identity, the error flag with its Exception, the Result object,
' sleeping, busy and cancellation flags, and the thread's background, priority and state values.
Namespace INTERFACEs

    Public Interface IThreadExProperty

        ReadOnly Property ID() As String
        ReadOnly Property Name() As String
        ReadOnly Property IsError() As Boolean
        ReadOnly Property Exception() As Exception
        ReadOnly Property Result() As Object
        ReadOnly Property Sleeping() As Boolean
        ReadOnly Property IsBusy() As Boolean
        ReadOnly Property CancellationPending() As Boolean
        ReadOnly Property IsBackground() As Boolean
        ReadOnly Property Priority() As System.Threading.ThreadPriority
        ''' <summary>
        ''' Kept separate from Priority, which uses System.Threading.ThreadPriority; this property
        ''' uses the ThreadPriorityLevel type instead.
        ''' </summary>
        ReadOnly Property PriorityLevel() As ThreadPriorityLevel
        ReadOnly Property State() As System.Threading.ThreadState
        ReadOnly Property IsAlive() As Boolean

    End Interface

End Namespace
