' Carries a LUT point array and a current point, filled by the second constructor or later through
' SetParams, so one instance can be refilled.
Namespace EventArgs
Public Class LUTsTLoadingEventArgs
    Inherits System.EventArgs

    Private _vLUT As DALDATOR.Core.Structures.STpoint()
    Private _vCurSTpoint As DALDATOR.Core.Structures.STpoint
    Public Sub New()
    End Sub

    Public Sub New(ByRef vLUT As DALDATOR.Core.Structures.STpoint(), ByRef vCurSTpoint As DALDATOR.Core.Structures.STpoint)
        SetParams(vLUT, vCurSTpoint)
    End Sub

    ''' <summary>
    ''' ByRef has no lasting effect: the array reference and a copy of the point are stored. Later
    ''' edits to the array show here, but edits to the caller's point do not.
    ''' </summary>
    Public Sub SetParams(ByRef vLUT As DALDATOR.Core.Structures.STpoint(), ByRef vCurSTpoint As DALDATOR.Core.Structures.STpoint)
        _vLUT = vLUT
        _vCurSTpoint = vCurSTpoint
    End Sub

    Public ReadOnly Property LUT As DALDATOR.Core.Structures.STpoint()
        Get
            Return _vLUT
        End Get
    End Property

    Public ReadOnly Property CurSTpoint As DALDATOR.Core.Structures.STpoint
        Get
            Return _vCurSTpoint
        End Get
    End Property
End Class

End Namespace
