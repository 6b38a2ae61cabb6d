' Extends IDrawAreaFile with an ActiveTool property of type DrawToolType, indexed by a Boolean
' argument.
Namespace INTERFACEs

    Public Interface IPointStreamViewerDrawArea
        Inherits INTERFACEs.IDrawAreaFile

        'Show Cursors, Bars, Comment:
        Property [ActiveTool](ByVal unique As Boolean) As Enums.DrawToolType

    End Interface

End Namespace
