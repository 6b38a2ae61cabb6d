' Draw list that picks the hottest or coldest ROI among the given draw objects.
Namespace INTERFACEs
Public Interface IRoiList
    Inherits IDrawList
    Function FindHottestRoi(ByVal vRoiObjects() As IDrawObject) As IRoiObject
    Function FindColdestRoi(ByVal vRoiObjects() As IDrawObject) As IRoiObject
End Interface
End Namespace
