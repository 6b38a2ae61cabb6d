' FAILED is 0, so a result that was never assigned reads as a failure.
Namespace Enums
Public Enum PortRequestResult
    FAILED
    SUCCESS
End Enum
End Namespace
