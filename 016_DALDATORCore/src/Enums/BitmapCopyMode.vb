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
    ''' <summary>
    ''' Copy the pixel memory directly (LockBits).
    ''' </summary>
    ByMemory = 32
End Enum
End Namespace
