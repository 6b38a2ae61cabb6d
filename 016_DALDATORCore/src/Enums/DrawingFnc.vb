' Drawing targets None, Frame and Bitmap, numbered 0 to 2.
Namespace Enums
Public Enum DrawingFnc
    None
    Frame
    Bitmap
End Enum
End Namespace
