' Windows versions numbered upward from Win31 = 1 to win10 = 14, with Unkwn at -1.
Namespace Enums
Public Enum OperationSystemType
    Unkwn = -1
    Win31 = 1
    Win95
    Win98
    WinME

    NT351
    NT_40
    W2000
    WinCE

    WinXP
    W2003
    Vista
    Wind7
    win8
    win10
End Enum
End Namespace
