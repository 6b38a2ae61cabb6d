' Timeout contract that combines functions, properties and events with IDisposable, plus a
' settable link to another ITimeOut implementation.
Namespace INTERFACEs

    Public Interface ITimeOut : Inherits ITimeOutFunction, ITimeOutProperty, ITimeOutEvents, IDisposable

        Sub SetTimeOutImpl(ByVal vTimeOutImpl As ITimeOut)
        ReadOnly Property TimeOutImpl() As ITimeOut

    End Interface

End Namespace
