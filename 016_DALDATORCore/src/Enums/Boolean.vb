Namespace Enums
''' <summary>
''' Additional Values for Boolean like Bit/Boolean or OnOff or  YesNo or TrueFalse
''' </summary>
''' <remarks></remarks>
Public Enum [Boolean]
    [False]
    ''' <summary>
    ''' [True] is 1, while CInt(True) in Visual Basic is -1, so direct casts between them do not
    ''' match.
    ''' </summary>
    [True]
End Enum
End Namespace
