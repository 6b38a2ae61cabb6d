Namespace Enums
''' <summary>
''' Keys of the CheckMessageBox texts a Language file holds (Language.Get(key, default)).
''' </summary>
Public Enum TransCheckMessageBox
    DontShowAgain
    Ok
    Yes
    No
    Cancel
    Abort
    Retry
    Ignore
End Enum
End Namespace
