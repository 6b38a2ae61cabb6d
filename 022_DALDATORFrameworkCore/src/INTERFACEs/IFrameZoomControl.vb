' Declares a zoom view tied to a frame display. The display is attached through
' SetFrameDisplayImpl, and the zoom factor and target-point mode are changed only through their
' setters and read back through read-only properties. ShowZoom and HideZoom toggle visibility.
Imports DALDATOR.Framework.Core.Enums

Namespace INTERFACEs
Public Interface IFrameZoomControl
    Inherits IBaseClassEx

#Region "Methods"
    Sub SetFrameDisplayImpl(vFrameDisplayImpl As IFrameDisplay)
    Sub UpdateZoomArea()
    Sub ShowZoom()
    Sub HideZoom()

    Sub SetZoomFactor(value As Integer)
    Sub SetZoomTargetPointMode(value As DALDATOR.Framework.Core.Enums.ZoomTargetPointMode)
#End Region

#Region "Properties"

#Region " "
    ReadOnly Property ZoomFactor As Integer
    ReadOnly Property ZoomTargetPointMode As DALDATOR.Framework.Core.Enums.ZoomTargetPointMode
    ReadOnly Property ZoomVisible As Boolean

    ReadOnly Property FrameZoomControl As IFrameZoomControl
    ReadOnly Property FrameDisplayImpl As IFrameDisplay
#End Region

#End Region

End Interface
End Namespace
