' Declares one parameterless CancelAsync method, with no result or callback.
Namespace INTERFACEs
    Public Interface ICancelAsync
        Sub CancelAsync()
    End Interface
End Namespace
