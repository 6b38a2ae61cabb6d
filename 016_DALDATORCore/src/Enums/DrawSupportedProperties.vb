Namespace Enums
''' <summary>
''' Indicate which Properties are Supported in which Context
''' </summary>
''' <remarks></remarks>
Public Enum DrawSupportedProperties
    ''' <summary>
    ''' These are bit values, so Color Or Text gives 5 for a context supporting both.
    ''' </summary>
    Color = 1
    Width = 1 << 1
    Text = 1 << 2
    DeInterlace = 1 << 3
End Enum
End Namespace
