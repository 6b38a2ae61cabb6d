' Whether the container fits the bitmap (0) or the bitmap fits the container (1).
Namespace Enums
Public Enum MonitorDisplayStyle
    FitContainerToBitmapSize
    FitBitmapSizeToContainer
End Enum
End Namespace
