Namespace Enums
''' <summary>
''' Used to specify the Location Container of a Child
''' </summary>
''' <remarks></remarks>
Public Enum MonitorAccessoriesTarget
    None    'Not used

    ''' <summary>
    ''' Left is 1 because None takes 0. The values follow position up to StatusStrip = 7.
    ''' </summary>
    Left
    Right
    Top
    Bottom

    Bitmap
    MenuStrip   'Not used here, used in MONITOR.CHART vor inizialize
    StatusStrip 'Not used here, used in MONITOR.CHART vor inizialize
End Enum
End Namespace
