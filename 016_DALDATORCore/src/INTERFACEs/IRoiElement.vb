' ROI component bound to one IRoiObject. HandleRoiAvailableTempData takes a RoiValueData, and a
' delegate type has the same signature.
Namespace INTERFACEs
Public Interface IRoiElement
    Inherits IRoiComponent

#Region "RoiObject "
    Sub SetRoiObject(ByVal value As INTERFACEs.IRoiObject)
    ReadOnly Property RoiObject() As INTERFACEs.IRoiObject

#End Region

#Region "Delegate"

    'calculate temp data
    Delegate Sub HandleRoiAvailableTempDataHandler(ByVal vTempData As Structures.RoiValueData)
    ' Verarbeitung tempData
    Sub HandleRoiAvailableTempData(ByVal vTempData As Structures.RoiValueData)

#End Region

End Interface
End Namespace
