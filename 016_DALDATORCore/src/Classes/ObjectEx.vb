#Region "Imports"
Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs
#End Region
Namespace Classes
    ''' <summary>
    ''' Provieds extension methods for objects
    ''' </summary>
    Public Class ObjectEx

#Region "Methodes"

        ''' <summary>
        ''' Disposes the Object
        ''' </summary>
        ''' <returns> True, if the Object was Disposed
        '''  False, if the Object doesn't implementing the IDisposable Interface
        '''  or the Object is marked as disposed (if the Object is IDisposableEx or Control)
        ''' </returns>
        ''' <remarks></remarks>
        ''' <example>
        ''' <code>
        '''Dim mControl As System.Windows.Forms.control = New System.Windows.Froms.Control
        '''mControl.Dispose()
        ''' </code>
        ''' -------------------------------------------------------------------------<br/>
        ''' is now equvient to<br/>
        ''' -------------------------------------------------------------------------<br/>
        ''' <code>
        '''Dim mControl As System.Windows.Forms.control = New System.Windows.Froms.Control
        '''ObjectEx.Dispose(mControl)
        ''' </code>
        ''' </example>
        Public Shared Function Dispose(ByRef obj As Object) As Boolean

            ' The ByRef argument is passed on; neither overload reassigns it.
            Return Dispose(obj, False)

        End Function

        ''' <summary>
        ''' Disposes the Object
        ''' </summary>
        ''' <param name="andReturnNull">Currently without effect</param>
        ''' <remarks></remarks>
        ''' <returns> True, if the Object was Disposed<br>
        '''  False, if the Object doesn't implementing the IDisposable Interface<br>
        '''  or the Object is marked as disposed (if the Object is IDisposableEx or Control)</br>
        ''' </returns>
        Public Shared Function Dispose(ByRef obj As Object, ByVal andReturnNull As Boolean) As Boolean
            ' Nothing and non-disposable objects return False without any call. Dispose runs
            ' before the checks, so the result reflects the state after disposal.
            If (TypeOf (obj) Is IDisposable) Then
                DirectCast(obj, IDisposable).Dispose()
                ' For IDisposableEx and Control, False means the object still reports IsDisposed
                ' False after Dispose. Any other IDisposable returns True without a check.
                If (TypeOf (obj) Is IDisposableEx) AndAlso (Not DirectCast(obj, IDisposableEx).IsDisposed) Then
                    Return False
                ElseIf (TypeOf (obj) Is Control) AndAlso (Not DirectCast(obj, Control).IsDisposed) Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Function
#End Region


    End Class
End Namespace
