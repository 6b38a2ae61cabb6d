Namespace Classes

    ''' <summary>
    ''' DALDATOR base class for all infrastructural classes (classes which can be instantiated)
    ''' </summary>
    <Serializable()>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Class DALDATORDisposableEx
        Implements INTERFACEs.IDisposableEx

#Region "ReadOnly Properties"

        ''' <summary>
        ''' Set by the first Dispose and never cleared. Derived classes may override how it is
        ''' reported.
        ''' </summary>
        Public Overridable ReadOnly Property IsDisposed As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
            Get
                Return _vIsDisposed
            End Get
        End Property

        Private _vIsDisposed As Boolean

#End Region

#Region "IDisposable Support"

        ''' <summary>
        ''' Override: Disposes the used elements in the respective class
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub Dispose(ByVal disposing As Boolean)
            If Not _vIsDisposed Then
                If disposing Then
                End If
            End If
            ' Set whether or not disposing is true, so repeated Dispose calls stay harmless.
            _vIsDisposed = True
        End Sub

        ''' <summary>
        ''' Publisher:Override: Disposed this instance.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose, INTERFACEs.IDisposableEx.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#Region "Protected Methods"

        ''' <summary>
        ''' The constructor is protected, so only derived classes can create instances.
        ''' </summary>
        Protected Sub New()
        End Sub

#End Region

    End Class

End Namespace
