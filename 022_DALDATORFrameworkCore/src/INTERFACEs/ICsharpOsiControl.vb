' Extends IOsiControl with read-only left and right pairs of same-scaling objects and channel
' point collections.
Namespace INTERFACEs
    Public Interface ICsharpOsiControl : Inherits IOsiControl

#Region "Properties"

        ReadOnly Property SameScalingChannel_Left() As IOsiSameScaling
        ReadOnly Property SameScalingChannel_Right() As IOsiSameScaling

        ReadOnly Property OsiChannels_Left() As DALDATOR.Framework.Core.Classes.OsiChannelPointCollection
        ReadOnly Property OsiChannels_Right() As DALDATOR.Framework.Core.Classes.OsiChannelPointCollection

#End Region

    End Interface

End Namespace
