' Outcome of a check: None, Ok, Err or Offline, numbered 0 to 3.
Namespace Enums
Public Enum CHECKRESULT
    None
    Ok
    Err
    Offline
End Enum
End Namespace
