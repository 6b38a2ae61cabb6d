' Contract for a disposable viewer, also an ICarSystem, attached to a zoom control whose optional
' flag defaults to True.
Namespace INTERFACEs

    Public Interface IZoomViewer : Inherits IDisposableEx, ICarSystem

        Sub SetZoomControl(ByVal value As IZoomControl, Optional ByVal vLimitedIfMousePositionOutOfRange As Boolean = True)
        ReadOnly Property ZoomControl() As IZoomControl

    End Interface

End Namespace
