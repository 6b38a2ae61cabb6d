' Extends an ROI component with an attached ROI object and a handler, plus its delegate type, for
' incoming RoiValueData.
Imports DALDATOR.Framework.Core.Structures


Namespace INTERFACEs

  Public Interface IRoiElement
    Inherits IRoiComponent
    ReadOnly Property RoiObject() As IRoiObject

    'Temp Data
    Sub SetRoiObject(value As IRoiObject)
    Delegate Sub HandleRoiAvailableTempDataHandler(vTempData As RoiValueData)
    Sub HandleRoiAvailableTempData(vTempData As RoiValueData)


  End Interface

End Namespace
