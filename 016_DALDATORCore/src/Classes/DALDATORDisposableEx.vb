Imports DALDATOR.Core.INTERFACEs

Namespace Classes

    ''' <summary>
    ''' Serializable, so the disposed flag travels with the object when it is serialized.
    ''' </summary>
    <System.Serializable(), System.Diagnostics.DebuggerNonUserCode()>
    Public Class DALDATORDisposableEx
        Implements IDisposableEx

#Region " Disposable "
        Private _vIsDisposed As Boolean

        Public Overridable ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
            Get
                Return Me._vIsDisposed
            End Get
        End Property

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Protected Sub New()
            MyBase.New()
        End Sub 'New

        ' IDisposable
        Protected Sub Dispose(ByVal disposing As Boolean)
            If Not Me._vIsDisposed Then
                If disposing Then
                End If
            End If
            Me._vIsDisposed = True
        End Sub 'Dispose

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Overridable Sub Dispose() Implements IDisposableEx.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            ' Subclasses that override Dispose should still call this so the flag gets set.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
