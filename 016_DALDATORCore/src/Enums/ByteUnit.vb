' Byte sizes as powers of 1024, up to GByte = 1,073,741,824.
Namespace Enums
Public Enum ByteUnit
    [Byte] = 1
    KByte = 1024
    MByte = 1024 * 1024
    GByte = 1024 * 1024 * 1024
    MB = MByte
End Enum
End Namespace
