' Adds an event handling mode to Enums; Automatic is zero, the default.
Partial Public Module Enums
    Public Enum EventMode
        Automatic
        Manual
        Disabled
        Undo
    End Enum
End Module
