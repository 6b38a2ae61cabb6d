''' <summary>
''' Declares an exception handler contract and an IDisposable that adds DisposeAsync and disposal
''' state flags to System.IDisposable.
''' </summary>
Public Module Interfaces
    Public Interface IErrorHandler
        Sub HandleException(ex As Exception)
    End Interface
    Public Interface IDisposable : Inherits System.IDisposable
        Function DisposeAsync() As Boolean
        ReadOnly Property IsDisposed() As Boolean
        ReadOnly Property IsDisposing() As Boolean
    End Interface
End Module
