' A list of integers that adds no members beyond List(Of Integer).
Namespace Classes

Public Class RoiPixelCollection : Inherits List(Of Integer)

End Class

End Namespace
