' Read-only status of a thread collection: cancellation, busy and alive flags, an ID, a
' Threading.ThreadState and a name.
Namespace INTERFACEs

    Public Interface IThreadExCollectionProperty

        ReadOnly Property CancellationPending() As Boolean

        ReadOnly Property IsBusy() As Boolean

        ReadOnly Property IsALive() As Boolean

        ReadOnly Property ID() As String

        ReadOnly Property State() As System.Threading.ThreadState

        ReadOnly Property Name() As String


    End Interface
End Namespace
