Namespace Obsolete.Enums
    ''' <summary>
    ''' Settings that effects the communication
    ''' </summary>
    ''' <remarks></remarks>   
    Public Enum DeviceSettings
        ''' <summary>
        ''' No setting choosen
        ''' </summary>
        ''' <remarks></remarks>
        None = 0
        ''' <summary>
        ''' Sets the Baudrate at wich the communication is running via the serial port
        ''' </summary>
        ''' <remarks></remarks>
        BaudRate = 1
        ''' <summary>
        ''' Sets the Address at wich the Device can be recognzed
        ''' </summary>
        ''' <remarks></remarks>
        Address = 2
        ''' <summary>
        ''' Sets if the carreturn is active and if a new line is set
        ''' </summary>
        ''' <remarks></remarks>
        Terminal = 4
    End Enum
End Namespace
