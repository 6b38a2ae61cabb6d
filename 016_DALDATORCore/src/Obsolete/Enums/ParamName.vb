Namespace Obsolete.Enums
    ''' <summary>
    ''' Name of the parameter
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ParamName

        ''' <summary>
        ''' No Parameter selected
        ''' </summary>
        ''' <remarks></remarks>
        None
        ''' <summary>
        ''' Refers to the Paramter ID of the device
        ''' </summary>
        ''' <remarks></remarks>
        ID
        ''' <summary>
        ''' Refers to the Paramter uni of the measuringscale
        ''' </summary>
        ''' <remarks></remarks>
        Unit
        ''' <summary>
        ''' Refers to the Paramter de
        ''' </summary>
        ''' <remarks></remarks>
        Temperature
        ''' <summary>
        ''' Refers to the Paramter Measurementrange
        ''' </summary>
        ''' <remarks></remarks>
        TemperatureRange
        ''' <summary>
        ''' Refers to the Paramter Measurementrange
        ''' </summary>
        ''' <remarks></remarks>
        TemperatureSubRange
        ''' <summary>
        ''' Refers to the Paramter de
        ''' </summary>
        ''' <remarks></remarks>
        Emissivity
        ''' <summary>
        ''' Refers to the Paramter su
        ''' </summary>
        ''' <remarks></remarks>
        su
        ''' <summary>
        ''' Refers to the Paramter st
        ''' </summary>
        ''' <remarks></remarks>
        st
        ''' <summary>
        ''' Refers to the Paramter pa
        ''' </summary>
        ''' <remarks></remarks>
        pa
        ''' <summary>
        ''' Refers to the Version of the device
        ''' </summary>
        ''' <remarks></remarks>
        Firmwareversion
        ''' <summary>
        ''' Refers to the Serialnumber of the device
        ''' </summary>
        ''' <remarks></remarks>
        Serialnumber
        ''' <summary>
        ''' Refers to the Articlenumber of the device
        ''' </summary>
        ''' <remarks></remarks>
        Articlenumber
        ''' <summary>
        ''' Refers to the Name of the device
        ''' </summary>
        ''' <remarks></remarks>
        Name

    End Enum
End Namespace
