' Pairs each ROI component dependency, the ROI, menu strip, status strip and dirty flag, with a
' setter and a read-only property, plus state and abort commands.
Namespace INTERFACEs

  Public Interface IRoiComponent
    Inherits IDisposableEx

    'Roi Property
    Sub SetROI(value As IROI)
    ReadOnly Property ROI As IROI

    'MenuStrip
    Sub SetMenuStrip(value As MenuStrip)
    ReadOnly Property MenuStrip As MenuStrip

    'StatusStrip
    Sub SetStatusStrip(value As StatusStrip)
    ReadOnly Property StatusStrip As StatusStrip

    'Enable / Disable
    Sub SetDirtyEnabled(ByVal value As Boolean)
    ReadOnly Property DirtyEnabled As Boolean

    Sub SetState()
    Sub Abort()

  End Interface

End Namespace
