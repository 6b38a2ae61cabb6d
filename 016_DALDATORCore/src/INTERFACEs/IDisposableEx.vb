Namespace INTERFACEs

    ''' <summary>
    ''' IDisposable that also tells whether Dispose has run.
    ''' </summary>
    Public Interface IDisposableEx
        Inherits IDisposable

        ReadOnly Property IsDisposed() As Boolean

    End Interface

End Namespace
