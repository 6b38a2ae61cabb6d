' Declares Cancel, with and without a wait given in milliseconds.
Namespace INTERFACEs
    Public Interface ICancelSync
        Sub Cancel()
        Sub Cancel(ByVal Milliseconds As Integer)
    End Interface
End Namespace
