Namespace Enums
''' <summary>
''' Replies a pyrometer gives to a write: "ok" accepted, "no" refused.
''' </summary>
Public Enum RESPONSE
    None
    ok
    no
End Enum
End Namespace
