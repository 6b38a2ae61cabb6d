' Enumerations naming the device settings, the device kinds, parameter groups and names, target
' functions and translatable parameters.
Namespace Enums
    Public Enum DeviceSettings
        None = 0

        ''' <summary>
        ''' Each setting is a distinct bit, so they combine: BaudRate Or Address is 3, and all three
        ''' give 7.
        ''' </summary>
        BaudRate = 1
        Address = 2
        Terminal = 4
    End Enum
    Public Enum DeviceType
        None = 0
        Pyrom
        DA6000
        PI6000
        IO
    End Enum
    Public Enum ParamGroup
        None
        Settings
        Properties
        PyromFunc
    End Enum
    Public Enum ParamName
        ''' <summary>
        ''' Members after None take consecutive values (ID 1, Unit 2, Temperature 3), so inserting a
        ''' member shifts every later value.
        ''' </summary>
        None = 0

        ID

        Unit
        Temperature
        TemperatureRange
        TemperatureSubRange

        Emissivity

        su
        st
        pa

        Firmwareversion
        Serialnumber
        Articlenumber
        Name
    End Enum

    Public Enum TargetFunc
        None
        value
        Range
    End Enum
    Public Enum TranslateParam
        Transmission
        t90
        CurrentOutput
        Address
        Baudrate
        TMB
        GMB
        Test
        Unit
        tCL
        mA_Simulation
        Emissivity
        OperationMode
    End Enum

End Namespace
