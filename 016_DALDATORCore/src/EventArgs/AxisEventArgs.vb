' Event argument classes that carry the control raising a change and an axis direction.
' CarSystemEventArgs only carries a car-system control. AxisEventArgs adds read-only type tests
' that sort its zoom control into same-scaling left, right or both, a channel, or a viewer, and
' exposes the viewer's range array.
Namespace EventArgs
Public Class CarSystemEventArgs : Inherits System.EventArgs

#Region "Properties"

    Public ReadOnly Property Control As INTERFACEs.ICarSystemControl
    Public ReadOnly Property Direction As Enums.Axis

#End Region

#Region "New"

    ''' <summary>
    ''' The direction defaults to Axis.None when omitted.
    ''' </summary>
    Public Sub New(carSystemControl As INTERFACEs.ICarSystemControl, Optional direction As Enums.Axis = Enums.Axis.None)
        Me._Control = carSystemControl
        Me._Direction = direction
    End Sub

#End Region

End Class

Public Class AxisEventArgs : Inherits System.EventArgs

#Region "Properties"

    Public ReadOnly Property Control As INTERFACEs.IZoomControl
    Public ReadOnly Property Direction As Enums.Axis
    ''' <summary>
    ''' Each IsSameScaling test is False for controls that do not implement IOsiSameScaling;
    ''' otherwise it compares Unique with Right, Left or All.
    ''' </summary>
    Public ReadOnly Property IsSameScalingRightControl As Boolean
        Get
            If Not TypeOf Me.Control Is INTERFACEs.IOsiSameScaling Then Return False
            Return CType(Me.Control, INTERFACEs.IOsiSameScaling).Unique = Enums.UniqueState.Right
        End Get
    End Property
    Public ReadOnly Property IsSameScalingLeftControl As Boolean
        Get
            If Not (TypeOf Me.Control Is INTERFACEs.IOsiSameScaling) Then Return False
            Return CType(Me.Control, INTERFACEs.IOsiSameScaling).Unique = Enums.UniqueState.Left
        End Get
    End Property
    Public ReadOnly Property IsSameScalingBothControl As Boolean
        Get
            If Not TypeOf Me.Control Is INTERFACEs.IOsiSameScaling Then Return False
            Return CType(Me.Control, INTERFACEs.IOsiSameScaling).Unique = Enums.UniqueState.All
        End Get
    End Property
    ''' <summary>
    ''' A control implementing both IOsiSameScaling and IOsiChannel counts as same scaling, not as a
    ''' channel.
    ''' </summary>
    Public ReadOnly Property IsChannelControl As Boolean
        Get
            If TypeOf Me.Control Is INTERFACEs.IOsiSameScaling Then Return False
            Return TypeOf Me.Control Is INTERFACEs.IOsiChannel
        End Get
    End Property
    Public ReadOnly Property IsViewerControl As Boolean
        Get
            Return TypeOf Me.Control Is INTERFACEs.IOsiControl
        End Get
    End Property
    ''' <summary>
    ''' Nothing unless the control is an IOsiControl.
    ''' </summary>
    Public ReadOnly Property RangeArray As Structures.RangeF()
        Get
            If TypeOf Me.Control Is INTERFACEs.IOsiControl Then
                Return CType(Me.Control, INTERFACEs.IOsiControl).RangeArray
            End If
            Return Nothing
        End Get
    End Property


#End Region

#Region "New"

    Public Sub New(control As INTERFACEs.IZoomControl, direction As Enums.Axis)
        ' VB names are case-insensitive, so _control and _direction are the auto-property backing
        ' fields.
        Me._control = control
        Me._direction = direction
    End Sub

#End Region

End Class
End Namespace
