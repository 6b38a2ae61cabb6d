' Severity of a debug message: WARNING is 0, ERROR 1 and INFO 2.
Namespace Enums
Public Enum DebugMsgType
    WARNING
    [ERROR]
    INFO
End Enum
End Namespace
