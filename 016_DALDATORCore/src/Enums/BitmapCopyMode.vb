Namespace Enums
''' <summary>
''' The values are powers of two and can be tested bitwise.
''' </summary>
Public Enum BitmapCopyMode
    None = 0
    Marshel = 1
    Graphics = 2
    NewBitmap = 4
    ByteArray = 8
    DrawFrame = 16
End Enum
End Namespace
