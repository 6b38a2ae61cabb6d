' Operating system bitness, whose values are the bit counts 32 and 64.
Namespace Enums
Public Enum OperationSystemBitType

    x86 = 32
    x64 = 64

End Enum
End Namespace
