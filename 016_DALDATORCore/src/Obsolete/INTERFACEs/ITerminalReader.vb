' Declares an empty interface in the obsolete namespace, with no members.
Namespace Obsolete.INTERFACEs

    Public Interface ITerminalReader
    End Interface

End Namespace
