' Grabber modes Sync (0) and Async (1), numbered by declaration order.
Namespace Enums
Public Enum GrabberMode

    Sync
    Async
End Enum
End Namespace
