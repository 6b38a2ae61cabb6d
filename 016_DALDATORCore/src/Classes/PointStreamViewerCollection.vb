' A List(Of IPointStreamViewerOffline) under its own name, adding no members.
Namespace Classes
Public Class PointStreamViewerCollection
    Inherits System.Collections.Generic.List(Of INTERFACEs.IPointStreamViewerOffline)
End Class
End Namespace
