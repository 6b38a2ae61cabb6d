Namespace Classes

    ''' <summary>
    ''' Filter für Änderungs-Benachrichtigungen der Registry
    ''' </summary>
    ''' <remarks></remarks>
    <Flags>
    Public Enum RegChangeNotifyFilter
        ''' <summary>
        ''' Because of Flags, values combine: Key Or Value = 5, and its ToString gives "Key, Value".
        ''' </summary>
        Key = 1
        Attribute = 2
        Value = 4
        Security = 8
    End Enum

End Namespace
