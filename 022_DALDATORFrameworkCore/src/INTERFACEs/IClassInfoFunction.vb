' Declares setters for a class name string and a class Type.
Namespace INTERFACEs
    Public Interface IClassInfoFunction

        Sub SetClassName(ByVal vNewClassName As String)
        Sub SetClassType(ByVal vNewClassType As Type)
    End Interface
End Namespace
