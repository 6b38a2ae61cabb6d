' Error reason codes, numbered implicitly from None (0) to ParentNotSet (11).
Namespace Enums
Public Enum Ex
    None
    NoIDIsSet
    IgnoreSaveHandle
    [Nothing]
    MinMaxEqually

    VALUE_Not_Readed

    InCompatible

    ObjectNotInitialized
    ObjectNotPresented
    ObjectDisposed
    ObjectNotRunning
    ParentNotSet
End Enum
End Namespace
