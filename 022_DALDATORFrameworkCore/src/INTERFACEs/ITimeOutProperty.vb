' Read-only timeout state: the configured timeout, a running flag, and a maximum with the current
' value, the latter declared in lower case.
Namespace INTERFACEs

    Public Interface ITimeOutProperty

        ReadOnly Property TimeOut() As Integer
        ReadOnly Property IsRunning() As Boolean
        ReadOnly Property Maximum() As Integer
        ReadOnly Property value() As Integer

    End Interface

End Namespace
