' ROI component exposing a read-only array of ROI elements.
Namespace INTERFACEs

  Public Interface IRoiManager
    Inherits IRoiComponent

    ReadOnly Property RoiElements As IRoiElement()

  End Interface

End Namespace
