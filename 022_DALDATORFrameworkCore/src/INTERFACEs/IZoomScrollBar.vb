' Contract for a disposable scroll bar attached to a zoom control through SetZoomControl.
Namespace INTERFACEs

    Public Interface IZoomScrollBar : Inherits IDisposableEx

        Sub SetZoomControl(ByVal value As IZoomControl)
        ReadOnly Property ZoomControl() As IZoomControl

    End Interface

End Namespace
