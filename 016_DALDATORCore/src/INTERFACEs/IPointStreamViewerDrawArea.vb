' Adds to IDrawAreaFile an ActiveTool property indexed by a unique flag.
Namespace INTERFACEs
Public Interface IPointStreamViewerDrawArea
    Inherits IDrawAreaFile

#Region "Properties"

#End Region

#Region "Settings"

#Region "Drawing"

    Overloads Property ActiveTool(ByVal [unique] As Boolean) As Enums.DrawToolType

#End Region

#End Region

End Interface
End Namespace
