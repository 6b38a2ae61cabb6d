Namespace Enums
''' <summary>
''' How an error is reported: thrown, or shown in a message box.
''' </summary>
Public Enum ThrowExMode
    ThrowException
    ShowMsgBox
End Enum
End Namespace
