' Three key names for a digital display, numbered 0 to 2.
Namespace Enums
Public Enum DigitalDisplayKeys
    SwitchContactCollection_Item_Index_Threshold
    SwitchContactCollectionCount
    DefaultColor
End Enum
End Namespace
