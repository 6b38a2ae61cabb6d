' Disposable scroll bar holding a reference to the IZoomControl it serves.
Namespace INTERFACEs
    Public Interface IZoomScrollBar
        Inherits IDisposableEx

        Sub SetZoomControl(ByVal value As IZoomControl)
        ReadOnly Property ZoomControl() As IZoomControl
    End Interface
End Namespace
