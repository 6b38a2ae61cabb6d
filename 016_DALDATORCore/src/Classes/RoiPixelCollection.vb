' A List(Of Integer) under its own type name that adds only an empty constructor.
Imports System.Drawing.Imaging

Namespace Classes
Public Class RoiPixelCollection
    Inherits List(Of Integer)

    Sub New()
    End Sub

End Class
End Namespace
