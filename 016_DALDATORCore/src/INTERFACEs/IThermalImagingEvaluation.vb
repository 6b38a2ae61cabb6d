' Declares a disposable, read-only evaluation snapshot. It pairs tooltip text with a color for
' spot temperature, range, emissivity and adjustment, and adds status flags and current values.
Namespace INTERFACEs
Public Interface IThermalImagingEvaluation
    Inherits IDisposableEx

    ReadOnly Property SpotTemperatureToolTipText() As String
    ReadOnly Property SpotTemperatureToolColor() As Color

    ReadOnly Property RangeToolTipText() As String
    ReadOnly Property RangeToolColor() As Color

    ReadOnly Property EmissivityToolTipText() As String
    ReadOnly Property EmissivityToolColor() As Color

    ReadOnly Property AdjustmentOnTrack() As Boolean
    ReadOnly Property AdjustmentWAIT() As Boolean
    ReadOnly Property AdjustmentToolTipText() As String
    ReadOnly Property AdjustmentToolColor() As Color

    ''' <summary>
    ''' PixelTemperature, PixelEvalutation, SelectedLutIndex, Unit, AutoRangeEnabled and
    ''' EmissivityAutoFindEnabled repeat members of IThermalImagingControl.
    ''' </summary>
    ReadOnly Property PixelTemperature() As Integer
    ReadOnly Property PixelEvalutation() As String

    ReadOnly Property RangeWAIT() As Boolean
    ReadOnly Property RangeOVER() As Boolean
    ReadOnly Property RangeUPPER() As Boolean
    ReadOnly Property RangeUNDER() As Boolean
    ReadOnly Property RangeLOW() As Boolean

    ReadOnly Property RangeT() As Structures.Range
    ReadOnly Property SelectedLutIndex() As Integer
    ReadOnly Property Unit() As Enums.TempUnit
    ReadOnly Property RangeOnTrack() As Boolean
    ReadOnly Property AutoRangeEnabled() As Boolean
    ReadOnly Property EmissivityWAIT() As Boolean
    ReadOnly Property EmissivityErr() As Boolean
    ReadOnly Property EmissivityOnTrack() As Boolean
    ReadOnly Property Emissivity() As Integer
    ReadOnly Property EmissivityAutoFindEnabled() As Boolean

End Interface
End Namespace
