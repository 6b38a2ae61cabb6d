' Disposes an object that implements IDisposable, reports whether it ended up disposed, and can
' clear the caller's variable.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
Public Class ObjectEx

    Public Shared Function Dispose(ByRef obj As Object) As Boolean
        Return Dispose(obj, False)
    End Function

    ''' <summary>
    ''' An object exposing IsDisposed through IDisposableEx or Control must report True afterwards,
    ''' while any other IDisposable counts as done. Nothing or a non-disposable object returns
    ''' False, and obj is cleared only on success.
    ''' </summary>
    Public Shared Function Dispose(ByRef obj As Object, andReturnNull As Boolean) As Boolean
        If TypeOf obj Is IDisposable Then
            CType(obj, IDisposable).Dispose()

            If TypeOf obj Is IDisposableEx AndAlso Not CType(obj, IDisposableEx).IsDisposed Then
                Return False
            ElseIf TypeOf obj Is Control AndAlso Not CType(obj, Control).IsDisposed Then
                Return False
            Else
                If andReturnNull Then
                    obj = Nothing
                End If

                Return True
            End If
        End If

        Return False
    End Function

End Class
End Namespace
