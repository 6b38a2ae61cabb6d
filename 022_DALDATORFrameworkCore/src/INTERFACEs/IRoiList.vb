' Draw list that also picks the hottest or coldest ROI from given draw objects.
Namespace INTERFACEs

  Public Interface IRoiList
    Inherits IDrawList

    Function FindHottestRoi(vRoiObjects As IDrawObject()) As IRoiObject
    Function FindColdestRoi(vRoiObjects As IDrawObject()) As IRoiObject


  End Interface

End Namespace
