' Disposable viewer holding its IZoomControl; the limit flag defaults to True.
Namespace INTERFACEs
    Public Interface IZoomViewer
        Inherits IDisposableEx
        Inherits ICarSystem

        Sub SetZoomControl(ByVal value As IZoomControl, Optional vLimitedIfMousePositionOutOfRange As Boolean = True)
        ReadOnly Property ZoomControl() As IZoomControl
    End Interface
End Namespace
