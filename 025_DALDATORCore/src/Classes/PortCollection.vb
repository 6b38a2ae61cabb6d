' A plain List of IPORT that adds no members of its own.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Public Class PortCollection
        Inherits System.Collections.Generic.List(Of IPORT)

    End Class
End Namespace
