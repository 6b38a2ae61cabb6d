' Extends IOsiControl with read-only left and right same-scaling channels and left and right
' OsiChannelPointCollection properties.
Imports DALDATOR.Core.Classes

Namespace INTERFACEs

    Public Interface ICsharpOsiControl
        Inherits IOsiControl

#Region "OsiSameScaling Interface"

        ReadOnly Property SameScalingChannel_Left() As IOsiSameScaling
        ReadOnly Property SameScalingChannel_Right() As IOsiSameScaling

#End Region

#Region "OsiChannelPoint"

        ReadOnly Property OsiChannels_Left() As OsiChannelPointCollection
        ReadOnly Property OsiChannels_Right() As OsiChannelPointCollection

#End Region

    End Interface
End Namespace
