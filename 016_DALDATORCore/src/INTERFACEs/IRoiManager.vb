' ROI component that exposes its ROI elements as an array.
Namespace INTERFACEs
Public Interface IRoiManager
    Inherits IROIComponent
#Region "RoiElements"
    ReadOnly Property RoiElements() As IROIElement()

#End Region

End Interface
End Namespace
