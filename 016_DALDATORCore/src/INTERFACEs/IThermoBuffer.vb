' Ties a frame buffer, a spot and a thermo-frame implementation to one imaging control, which is
' set through SetThermalImagingControl and read back afterwards.
Namespace INTERFACEs

    Public Interface IThermoBuffer
        Inherits IBaseClassEx

        Sub SetThermalImagingControl(ByVal vThermalImagingControl As IThermalImagingControl)

        ReadOnly Property FrameBuffer() As IFrameBuffer
        ReadOnly Property ThermalImagingControl() As IThermalImagingControl
        ReadOnly Property FrameSpotImpl() As IFrameSpot
        ReadOnly Property ThermoFrameImpl() As IThermoFrame

    End Interface

End Namespace
