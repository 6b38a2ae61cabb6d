' Carries a lookup table of STpoint and a current point. The empty constructor lets one instance
' be filled later through SetParams.
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace EventArgs
    Public Class LUTsTLoadingEventArgs
        Inherits System.EventArgs
        Private _vLUT() As STpoint
        Private _vCurSTpoint As STpoint

        Public Sub New()

        End Sub
        Public Sub New(ByRef vLUT() As STpoint, ByRef vCurSTpoint As STpoint)
            SetParams(vLUT, vCurSTpoint)
        End Sub

        ''' <summary>
        ''' Keeps the array reference, so LUT returns the caller's array and edits to its elements
        ''' are shared both ways. ByRef changes nothing here, since the parameters are not
        ''' reassigned.
        ''' </summary>
        Public Sub SetParams(ByRef vLUT() As STpoint, ByRef vCurSTpoint As STpoint)
            _vLUT = vLUT
            _vCurSTpoint = vCurSTpoint
        End Sub

        Public ReadOnly Property LUT() As STpoint()
            Get
                Return _vLUT
            End Get
        End Property
        Public ReadOnly Property CurSTpoint() As STpoint
            Get
                Return _vCurSTpoint
            End Get
        End Property

    End Class
End Namespace
