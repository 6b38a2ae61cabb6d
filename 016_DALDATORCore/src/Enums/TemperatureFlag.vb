Namespace Enums
''' <summary>
''' Codes a pyrometer sends in place of a temperature; each value is the code itself (Pyrometry.Temperature). Unknown marks an ordinary reading.
''' </summary>
Public Enum TemperatureFlag
    Unknown = 0
    Err2 = 7444
    Err1 = 7555
    WAIT = 7777
    PILT = 8000
    OVER = 8888
    LOST = 9000
    WAIT2 = 9999
    Empty = 10000
    LOW = 10001
    BadRng = 10002
    Pause = 10003
    Threshold = 10004
End Enum
End Namespace
