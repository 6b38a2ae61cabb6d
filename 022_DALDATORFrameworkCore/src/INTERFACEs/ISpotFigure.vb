' Describes a spot shape of a SpotFigure kind, with hit tests for interior and edge points, and
' location and size set separately by integer coordinates.
Imports DALDATOR.Framework.Core.Enums

Namespace INTERFACEs

  Public Interface ISpotFigure
    Function Contains(x As Integer, y As Integer) As Boolean
    Function IsEdge(x As Integer, y As Integer) As Boolean

    Sub SetLocation(x As Integer, y As Integer)
    Sub SetSize(width As Integer, height As Integer)

    ReadOnly Property X As Integer
    ReadOnly Property Y As Integer
    ''' <summary>
    ''' Left, Right, Top and Bottom are read-only bounds; in this contract they change only through
    ''' SetLocation and SetSize.
    ''' </summary>
    ReadOnly Property Left As Integer
    ReadOnly Property Right As Integer
    ReadOnly Property Top As Integer
    ReadOnly Property Bottom As Integer

    ReadOnly Property Figure As SpotFigure
    ReadOnly Property Location As Point
    ReadOnly Property Size As Size
    ReadOnly Property Diameter() As Integer
    ReadOnly Property Height() As Integer
    ReadOnly Property Width() As Integer

  End Interface

End Namespace
