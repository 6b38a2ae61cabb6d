Namespace Obsolete.Enums
    ''' <summary>
    ''' Type of the Device
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DeviceType
        ''' <summary>
        ''' No Type selected
        ''' </summary>
        ''' <remarks></remarks>
        None
        ''' <summary>
        ''' Type of the device is a pyrometer
        ''' </summary>
        ''' <remarks></remarks>
        Pyrom
        ''' <summary>
        ''' Type of the device is a DA6000
        ''' </summary>
        ''' <remarks></remarks>
        DA6000
        ''' <summary>
        ''' Type of the device is a Pi6000
        ''' </summary>
        PI6000
        ''' <summary>
        ''' Type of the device are inputs and outputs
        ''' </summary>
        ''' <remarks></remarks>
        IO
    End Enum
End Namespace
