' Extends IDrawObject with a region-building step that reports success as a Boolean, and an
' Invalidate call.
Namespace INTERFACEs

    Public Interface IDrawRegion
        Inherits IDrawObject

#Region "DrawRegion"

        'DrawRegion
        Function CreateRegion() As Boolean

#End Region

#Region "Wird beim Verschieben / Skalieren der Figur aufgerufen."

        Sub Invalidate()

#End Region

    End Interface

End Namespace
