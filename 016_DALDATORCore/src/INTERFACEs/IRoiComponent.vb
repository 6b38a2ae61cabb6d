' Base for ROI parts. Each holds an IROI, a menu strip and a status strip, set through Subs and
' read back through properties. It also carries a dirty-enabled flag and the SetState and Abort
' operations.
Namespace INTERFACEs
Public Interface IRoiComponent
    Inherits IDisposableEx

    Sub SetROI(ByVal value As INTERFACEs.IROI)
    ReadOnly Property ROI() As INTERFACEs.IROI
    Sub SetMenuStrip(ByVal value As System.Windows.Forms.MenuStrip)
    ReadOnly Property MenuStrip() As System.Windows.Forms.MenuStrip
    Sub SetStatusStrip(ByVal value As System.Windows.Forms.StatusStrip)
    ReadOnly Property StatusStrip() As System.Windows.Forms.StatusStrip

#Region "IElementAssure"

    Sub SetDirtyEnabled(ByVal value As Boolean)
    ReadOnly Property DirtyEnabled() As Boolean

#End Region

    Sub SetState()
    Sub Abort()

End Interface
End Namespace
