' A frame that also wraps another IThermoFrame, which is set through SetThermoFrameImpl and
' exposed as ThermoFrameImpl.
Namespace INTERFACEs
    Public Interface IThermoFrameControl
        Inherits IThermoFrame

        Sub SetThermoFrameImpl(ByVal vThermoFrameImpl As IThermoFrame)

        ReadOnly Property ThermoFrameImpl() As IThermoFrame

    End Interface
End Namespace
