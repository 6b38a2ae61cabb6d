Namespace Enums

    ''' <summary>
    ''' Settings keys of the thermal imaging view: the user three-colour palette's thresholds and colour
    ''' schema (023 User3ColorPalette.LoadFromSettings/SaveToSettings).
    ''' </summary>
    Public Enum ThermalImagingKeys
        VideoPalette_ThresholdTop
        VideoPalette_ThresholdBtm
        VideoPalette_SchemaIdx
    End Enum

End Namespace
