' Declares a figure with a position and a size, with hit tests for whether a point lies inside it
' or on its edge. Every geometry property is read-only, so callers change position and size only
' through SetLocation and SetSize. Figure reports the shape kind.
Namespace INTERFACEs
Public Interface ISpotFigure

    Function Contains(ByVal x As Integer, ByVal y As Integer) As Boolean
    Function IsEdge(ByVal x As Integer, ByVal y As Integer) As Boolean
    Sub SetLocation(ByVal x As Integer, ByVal y As Integer)
    Sub SetSize(ByVal width As Integer, ByVal height As Integer)

    ReadOnly Property X() As Integer
    ReadOnly Property Y() As Integer
    ReadOnly Property Left() As Integer
    ReadOnly Property Right() As Integer
    ReadOnly Property Top() As Integer
    ReadOnly Property Bottom() As Integer
    ReadOnly Property Figure() As Enums.SpotFigure
    ReadOnly Property Location() As System.Drawing.Point
    ReadOnly Property Size() As System.Drawing.Size
    ReadOnly Property Diameter() As Integer
    ReadOnly Property Height() As Integer
    ReadOnly Property Width() As Integer

End Interface
End Namespace
