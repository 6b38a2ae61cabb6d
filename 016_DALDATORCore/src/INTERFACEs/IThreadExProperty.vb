' Read-only view of a thread wrapper's identity, outcome and run state. It covers the error flag
' with its exception, the result object, busy, sleeping and cancellation flags, and thread
' priority and state values.
Namespace INTERFACEs

    Public Interface IThreadExProperty

        ReadOnly Property ID() As String
        ReadOnly Property Name() As String

        ReadOnly Property IsError() As Boolean
        ReadOnly Property Exception() As System.Exception
        ReadOnly Property Result() As Object

        ReadOnly Property Sleeping() As Boolean
        ReadOnly Property IsBusy() As Boolean
        ReadOnly Property CancellationPending() As Boolean
        ReadOnly Property IsBackground() As Boolean

        ''' <summary>
        ''' Priority uses System.Threading.ThreadPriority while PriorityLevel uses
        ''' System.Diagnostics.ThreadPriorityLevel; the two enums have different member sets.
        ''' </summary>
        ReadOnly Property Priority() As System.Threading.ThreadPriority
        ReadOnly Property PriorityLevel() As System.Diagnostics.ThreadPriorityLevel
        ''' <summary>
        ''' ThreadState is a flags enum, so a state can combine several values and should be tested
        ''' bitwise rather than by equality.
        ''' </summary>
        ReadOnly Property State() As System.Threading.ThreadState

        ReadOnly Property IsAlive() As Boolean

    End Interface

End Namespace
