' Two stream modes: Polling is 0 and Burst is 1 by declaration order.
Namespace Enums
Public Enum DaldatorTcpPortStreamMode
    Polling
    Burst
End Enum
End Namespace
